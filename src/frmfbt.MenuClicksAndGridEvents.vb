' Handles the menu clicks, grid events and option buttons of frmfbt. Most GST menu handlers read
' the packed string in column 27 of the current msfg1 row, pull out keyed entries such as
' SHOWXLXPORT, JSONGRPID or DATFILE, and use the clicked item's Tag to pick an import or export
' routine. Other handlers forward to another click handler on this form or to one on frmmain.
' mnuOpenpath and mnuRetunstps do nothing except leave a marker in mnuOther.Tag. The option
' buttons write 0 or 1 into cell (0,6) of msfg1 and recalculate, and the handlers trap errors with
' On Error and log them through msglog with the handler's name.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form


	''' <summary>
	''' Handles a menu control array, with GetIndex giving the clicked item. The Tag is trimmed and
	''' uppercased, so the match ignores case: "APPEND" calls the import with False and "OVERWRITE"
	''' with True. Any other tag skips the import but still gives focus back to the grid.
	''' </summary>
	Public Sub mnuGSTimport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTimport.Click
		Dim Index As Integer = mnuGSTimport.GetIndex(eventSender)
		Dim tmp_id As String
		On Error GoTo ErrHandler
		' The extra parentheses make the grid cell an expression, so a ByRef parameter cannot
		' write back into column 27. The SHOWXLXPORT entry is passed to the import as its id.
		tmp_id = modFunction4.getSpaceColSpecialStringValues((msfg1.TextMatrix(msfg1.Row, 27)), "SHOWXLXPORT", 0)
		Select Case UCase(Trim(mnuGSTimport(Index).Tag))
			Case "APPEND"
				GSTImportFromExcel_Click((tmp_id), False)
			Case "OVERWRITE"
				GSTImportFromExcel_Click((tmp_id), True)
		End Select
		' Runs after either branch but not after an error, because the error jumps straight to the
		' handler.
		ModFilter.SetBackFocus(msfg1)
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuGSTimport_Click", False, True)
	End Sub

	''' <summary>
	''' Both tags call the same export with the same arguments, except the first one: True for
	''' "GSTWITHDATA" and False for "GSTWITHOUTDATA2". Any other tag does nothing.
	''' </summary>
	Public Sub mnuGSTXlXptData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTXlXptData.Click
		Dim Index As Integer = mnuGSTXlXptData.GetIndex(eventSender)
		Dim tmp_id As String
		On Error GoTo ErrHandler
        tmp_id = modFunction4.getSpaceColSpecialStringValues((msfg1.TextMatrix(msfg1.Row, 27)), "SHOWXLXPORT", 0)
        Select Case UCase(Trim(mnuGSTXlXptData(Index).Tag))
            Case "GSTWITHDATA"
                ExportFormatToExcel_GST(True, tmp_id, True, "", False, False, "", 0)
            Case "GSTWITHOUTDATA2"
                ExportFormatToExcel_GST(False, tmp_id, True, "", False, False, "", 0)
        End Select
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuGSTXlXptData_Click", False, True)
	End Sub

	Public Sub mnuGSTXlXptwithoutData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTXlXptwithoutData.Click
		Dim Index As Integer = mnuGSTXlXptwithoutData.GetIndex(eventSender)
		Dim tmp_id As String
		On Error GoTo ErrHandler
        ' Unlike the handlers above, this one reads the SHOWXLXPORT id only in the branch that
        ' uses it.
        Select Case UCase(Trim(mnuGSTXlXptwithoutData(Index).Tag))
            Case "GSTWITHOUTDATAALL"
                tmp_id = modFunction4.getSpaceColSpecialStringValues((msfg1.TextMatrix(msfg1.Row, 27)), "SHOWXLXPORT", 0)
                ExportFormatToExcel_GST(False, tmp_id, True, "", False, False, "", 0)
            Case "GSTWITHOUTDATATALLY"
                ' IsTallyImport is set to 1 only for the length of this export call and put back
                ' to 0 afterwards.
                filemodule.IsTallyImport = 1
                modFunction2.ExportSubWindowFormatToExcel(Me, msfg1, txtinput, lstsalaryitems, CommonDialog1Save, Nothing, "", False, False, 0, False)
                filemodule.IsTallyImport = 0
        End Select
		Exit Sub
ErrHandler: 
		' Resets the flag here as well, so a failed export cannot leave IsTallyImport at 1 for
		' later calls.
		filemodule.IsTallyImport = 0
		modFunction.msglog(Err.Description + Space(10) + "mnuGSTXlXptwithoutData_Click", False, True)
	End Sub

	''' <summary>
	''' Forwards to another handler and passes that handler's own menu item as the sender, so it
	''' sees the control it expects.
	''' </summary>
	Public Sub mnuImportandoverwriteRC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportandoverwriteRC.Click
		On Error GoTo ErrHandler
        Call mnuImportOverwriteRC_Click(mnuImportOverwriteRC, New System.EventArgs())
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuImportandoverwriteRC_Click", False, True)
	End Sub

	Public Sub mnuImportoverwriteother_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportoverwriteother.Click
		On Error GoTo ErrHandler
        Call mnuImportOverwriteRC1_Click(mnuImportOverwriteRC1, New System.EventArgs())
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuImportoverwriteother_Click", False, True)
	End Sub

	Public Sub mnuImportoverwriteSW_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportoverwriteSW.Click
		On Error GoTo ErrHandler
		' The GST import path runs only when all four conditions hold. For example, with
		' ay_First_part 2019, or when inchildwindow is True, the ordinary overwrite handler runs
		' instead. The GST path passes an empty id and True for overwrite.
		If filemodule.GST_Software = 0 And special_sw_name = "92E" And filemodule.ay_First_part >= 2020 And inchildwindow = False Then
			Call GSTImportFromExcel_Click("", True)
		Else
            Call mnuImportOverwrite_Click(mnuImportOverwrite, New System.EventArgs())
		End If
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuImportoverwriteSW_Click", False, True)
	End Sub

	Public Sub mnuITR8details_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuITR8details.Click
		On Error GoTo ErrHandler
        ' Calls EnterITRForms for "Form8" first and then clicks toolbar button 0. The show and XML
        ' handlers below do these two steps in the opposite order.
        frmmain.EnterITRForms("Form8", False, False, False)
        Call Toolbar3_ButtonClick(Toolbar3.Items.Item(0), New System.EventArgs())
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuITR8details_Click", False, True)
	End Sub

	Public Sub mnuITR8show_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuITR8show.Click
		On Error GoTo ErrHandler
        ' Toolbar button 0 is clicked before the frmmain call, and toolbar_enterdetailsclick runs
        ' after it.
        Call Toolbar3_ButtonClick(Toolbar3.Items.Item(0), New System.EventArgs())
        frmmain.ShowITRForms("Form8", False, 0, "DOC", 0, False, "", 0, 0)
		frmmain.toolbar_enterdetailsclick(False, False, "")
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuITR8show_Click", False, True)
	End Sub

	Public Sub mnuITR8xml_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuITR8xml.Click
		On Error GoTo ErrHandler
        Call Toolbar3_ButtonClick(Toolbar3.Items.Item(0), New System.EventArgs())
        frmmain.XMLITRForms("Form8", False, "")
		frmmain.toolbar_enterdetailsclick(False, False, "")
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuITR8xml_Click", False, True)
	End Sub

	Public Sub mnuOnlineChallanArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineChallanArray.Click
		Dim Index As Integer = mnuOnlineChallanArray.GetIndex(eventSender)
		On Error GoTo ErrHandler
        ' Passes the clicked item's Tag unchanged. The single-item handler below passes its own
        ' Tag to the same frmmain routine.
        frmmain.mnuOnlineChallanArray_Click_event(mnuOnlineChallanArray(Index).Tag, False)
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuOnlineChallanArray_Click", False, True)
	End Sub

	Public Sub mnuOnlineWtxChallan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineWtxChallan.Click
		On Error GoTo ErrHandler
        frmmain.mnuOnlineChallanArray_Click_event(mnuOnlineWtxChallan.Tag, False)
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuOnlineWtxChallan_Click", False, True)
	End Sub

	Public Sub mnuOpenpath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpenpath.Click
		On Error GoTo ErrHandler
		' Only records this item's name in mnuOther.Tag and takes no other action here.
		mnuOther.Tag = mnuOpenpath.Name
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuOpenpath_Click", False, True)
	End Sub

	Public Sub mnuOtherAddtoex_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOtherAddtoex.Click
		On Error GoTo ErrHandler
        Call mnuImportAddRC1_Click(mnuImportAddRC1, New System.EventArgs())
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuOtherAddtoex_Click", False, True)
	End Sub

	Public Sub mnuRCaddtoex_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRCaddtoex.Click
		On Error GoTo ErrHandler
        Call mnuImportAddRC_Click(mnuImportAddRC, New System.EventArgs())
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuRCaddtoex_Click", False, True)
	End Sub

	''' <summary>
	''' Works like mnuGSTimport_Click, but "OVERWRITE" first goes through upload checks that can end
	''' the handler without importing.
	''' </summary>
	Public Sub mnusubXlExpt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubXlExpt.Click
		Dim Index As Integer = mnusubXlExpt.GetIndex(eventSender)
		Dim tmp_id As String
		On Error GoTo ErrHandler
		tmp_id = modFunction4.getSpaceColSpecialStringValues((msfg1.TextMatrix(msfg1.Row, 27)), "SHOWXLXPORT", 0)
		Select Case UCase(Trim(mnusubXlExpt(Index).Tag))
			Case "APPEND"
				GSTImportFromExcel_Click((tmp_id), False)
			Case "OVERWRITE"
                ' The checks apply only when ay_First_part is 2023 or later and the JSONGRPID
                ' entry is GSTR1. Earlier years and other groups go straight to the overwrite
                ' import.
                If filemodule.ay_First_part >= 2023 And UCase(Trim(modFunction4.getSpaceColSpecialStringValues((msfg1.TextMatrix(msfg1.Row, 27)), "JSONGRPID", 0))) = "GSTR1" Then
                    ' A row whose status column 4 reads "COMPLETED" is never overwritten. The
                    ' message shown depends on isGST_UploadinvoiceIFF_selected, and the handler
                    ' exits before giving focus back.
                    If UCase(Trim(msfg1.TextMatrix(msfg1.Row, 4))) = "COMPLETED" Then
                        If isGST_UploadinvoiceIFF_selected(False, Nothing) Then
                            MsgWelrezo("2545", "", "", "")
                        Else
                            MsgWelrezo("2532", "", "", "")
                        End If
                        Exit Sub
                    Else
                        ' InStr with Text compare ignores case. If the "$%AvoidLock$%" marker
                        ' appears anywhere in column 27, the earlier-upload check is skipped and
                        ' the import goes ahead.
                        If InStr(1, (msfg1.TextMatrix(msfg1.Row, 27)), "$%AvoidLock$%", CompareMethod.Text) = 0 Then
                            Dim defemailid As Boolean
                            ' File and Category are both taken from the DATFILE entry of column
                            ' 27. defemailid starts as False and is read after the call to choose
                            ' the message.
                            If IsGSTRAlreadyUploaded(getArgColVal("File", modFunction4.getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0)), getArgColVal("Category", modFunction4.getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0)), True, defemailid, Nothing) Then
                                If Not defemailid Then
                                    If UCase(Trim(modFunction4.getSpaceColSpecialStringValues((msfg1.TextMatrix(msfg1.Row, 27)), "JSONGRPID", 0))) = "GSTR7" Then
                                        MsgWelrezo("2009", "", "", "")
                                    Else
                                        MsgWelrezo("1659", "", "", "")
                                    End If
                                Else
                                    MsgWelrezo(1772, "", "", "")
                                End If
                                ' Whichever message was shown, an earlier upload ends the handler
                                ' before the overwrite import runs.
                                Exit Sub
                            End If
                        End If
                    End If

                End If
                ' Reached for "OVERWRITE" whenever none of the checks above exited.
                GSTImportFromExcel_Click((tmp_id), True)
		End Select
		ModFilter.SetBackFocus(msfg1)
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnusubXlExpt_Click", False, True)
	End Sub

	Public Sub mnuRetunstps_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRetunstps.Click
		Dim Index As Integer = mnuRetunstps.GetIndex(eventSender)
		Dim str_form As String
		Dim str_menutag As String
		On Error GoTo ErrHandler
		' The menu tag is kept trimmed and uppercased, and it goes into the marker exactly as
		' stored.
		str_menutag = UCase(Trim(mnuRetunstps(Index).Tag))
        ' Takes the File value from the DATFILE entry and removes every "Form_" (Replace from
        ' position 1, count -1, ignoring case), then uppercases the rest. For example,
        ' "Form_gstr2" becomes "GSTR2".
        str_form = UCase(Trim(Replace(getArgColVal("File", modFunction4.getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0)), "Form_", "", 1, -1, CompareMethod.Text)))
		' With no form name the handler exits, and mnuOther.Tag keeps its previous value.
		If Trim(str_form) = "" Then Exit Sub
		Dim tmp_gst_anual As Integer
		' The annual case needs all three conditions: special_sw_name "GSTANNUAL", a tag of
		' "GETDATA2A_ANNUAL" or "GETDATA2B_ANNUAL", and a form of "GSTR2".
		tmp_gst_anual = If(special_sw_name = "GSTANNUAL" _
			AndAlso (str_menutag = "GETDATA2A_ANNUAL" OrElse str_menutag = "GETDATA2B_ANNUAL") _
			AndAlso str_form = "GSTR2", 1, 0)
		If tmp_gst_anual <> 0 Then
			str_form = "GSTR9"
		End If
		' Builds a marker of key and value pairs, each ended by "|". For example, the annual case
		' above gives "#MEnutag$GETDATA2A_ANNUAL|#GSTRTAg$GSTR9|".
		mnuOther.Tag = "#MEnutag$" + str_menutag + "|#GSTRTAg$" + str_form + "|"
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuRetunstps_Click", False, True)
	End Sub

	Public Sub mnuselfchallan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuselfchallan.Click
		On Error GoTo ErrHandler
		' Forwards to frmmain with Nothing as the sender.
		frmmain.mnuFbtSelf_Click(Nothing, New System.EventArgs())
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuselfchallan_Click", False, True)
	End Sub

	Public Sub mnuSWpasteaddex_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSWpasteaddex.Click
		On Error GoTo ErrHandler
		Call mnuImportAdd_Click(mnuImportAdd, New System.EventArgs())
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuSWpasteaddex_Click", False, True)
	End Sub

	Public Sub mnuWtxChallan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWtxChallan.Click
		On Error GoTo ErrHandler
		frmmain.mnuWealthtaxchallan_Click(Nothing, New System.EventArgs())
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "mnuWtxChallan_Click", False, True)
	End Sub

	''' <summary>
	''' The handler has an empty body, so a click on this grid triggers no action here.
	''' </summary>
	Private Sub msfg_fbt_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.ClickEvent
		On Error GoTo ErrHandler
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "msfg_fbt_Click", False, True)
	End Sub

	Private Sub msfg_fbt_KeyUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfg_fbt.KeyUpEvent
		On Error GoTo ErrHandler
        ' Hands the key code and shift state to FormKeyUpEvent. The handler does nothing after
        ' that call.
        FormKeyUpEvent(eventArgs.keyCode, eventArgs.shift)
		If eventArgs.keyCode = 0 Then Exit Sub
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "msfg_fbt_KeyUp", False, True)
	End Sub

	Private Sub msfg_fbt_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg_fbt.LeaveCell
		On Error GoTo ErrHandler
		' While no_rwcl_chg equals IS1, leaving a cell neither refreshes the combo picture nor
		' redraws the active-cell border.
		If no_rwcl_chg = IS1 Then Exit Sub
        FlexRowCurCellComboPicSet(msfg_fbt, True)
		setborder4activecell(msfg_fbt, True)
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "msfg_fbt_LeaveCell", False, True)
	End Sub

	Private Sub msfg_fbt_MouseWheelEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseWheelEvent) Handles msfg_fbt.MouseWheelEvent
		On Error GoTo ErrHandler
		'vb6 scroll event doesn't fired all time when we are rolling the mouse wheel
		'so when the vertical scrollbar is not shown we fire the scroll event manually
		If Not msfg_fbt.ScrollBarVisible(wingridCAERPV1.ScrollBarsSettings.wgScrollBarVertical) Then
			' Only upward scrolling (a positive Delta) raises the scroll handler; downward wheel
			' movement is ignored here.
			If eventArgs.Delta > 0 Then
				Call msfg_fbt_Scroll(msfg_fbt, New System.EventArgs())
			End If
		End If
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "msfg_fbt_MouseWheel", False, True)
	End Sub

	Private Sub msfg1_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.ClickEvent
		On Error GoTo ErrHandler
        Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "MSFG1_Click", False, True)
	End Sub

	Private Sub msfg1_KeyUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfg1.KeyUpEvent
		On Error GoTo ErrHandler
        FormKeyUpEvent(eventArgs.keyCode, eventArgs.shift)
        If eventArgs.keyCode = 0 Then Exit Sub
        If Me.Visible = False Then Exit Sub
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "MSFG1_Click", False, True)
	End Sub

	Private Sub msfg1_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.LeaveCell
		On Error GoTo ErrHandler
        ' Unlike msfg_fbt_LeaveCell, this handler has no no_rwcl_chg guard and does not redraw the
        ' border.
        FlexRowCurCellComboPicSet(msfg1, True)
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "msfg1_LeaveCell", False, True)
	End Sub

	Private Sub msfg1_MouseWheelEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseWheelEvent) Handles msfg1.MouseWheelEvent
		On Error GoTo ErrHandler
		'vb6 scroll event doesn't fired all time when we are rolling the mouse wheel
		'so when the vertical scrollbar is not shown we fire the scroll event manually
		If Not msfg1.ScrollBarVisible(wingridCAERPV1.ScrollBarsSettings.wgScrollBarVertical) Then
			' As with msfg_fbt, only a positive Delta calls the scroll handler.
			If eventArgs.Delta > 0 Then
				Call msfg1_Scroll(msfg1, New System.EventArgs())
			End If
		End If
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "msfg1_MouseWheel", False, True)
	End Sub

	Private Sub optconsolidated_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optconsolidated.CheckedChanged
		' CheckedChanged fires for the button being cleared as well as the one being set. Only the
		' newly checked button acts, so the change is applied once.
		If eventSender.Checked Then
			On Error GoTo ErrHandler
			' While the form is still initializing, setting the option programmatically must not
			' mark the file as edited.
			If filemodule.IsInitializing = True Then Exit Sub
			If (txtinput.Visible = True) Then
				' Calls the Leave handler of txtinput while it is visible, so its pending entry is
				' handled before the grid option changes.
				Call txtinput_Leave(txtinput, New System.EventArgs())
			End If
			makeinvisible()
			' Passes IS1, which makes change_option store "1". optindustry passes IS0, which
			' stores "0".
			change_option(IS1)
			Exit Sub
ErrHandler: 
			modFunction.msglog(Err.Description + Space(10) + "optconsolidated_Click", False, True)
		End If
	End Sub

	Private Sub optindustry_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optindustry.CheckedChanged
		If eventSender.Checked Then
			On Error GoTo ErrHandler
			If filemodule.IsInitializing = True Then Exit Sub
			If (txtinput.Visible = True) Then
				Call txtinput_Leave(txtinput, New System.EventArgs())
			End If
			makeinvisible()
			change_option(IS0)
			Exit Sub
ErrHandler: 
			modFunction.msglog(Err.Description + Space(10) + "optindustry_Click", False, True)
		End If
	End Sub


	''' <summary>
	''' Keeps the option value in cell (0,6) of msfg1. Any optnum other than IS0 stores "1". Redraw
	''' is switched off while the cell changes and restored afterwards, on the error path too.
	''' </summary>
	Private Sub change_option(ByRef optnum As Byte)
		On Error GoTo ErrHandler
		Dim temp_true As Boolean
        Dim i_col_optind As Integer = 0

        Const i_col_optval As Integer = 6
        temp_true = msfg1.Redraw
        msfg1.Redraw = False
		' The grid must have at least one row and seven columns before row 0, column 6 can be
		' addressed. Otherwise nothing changes.
		If msfg1.Rows > i_col_optind And msfg1.Cols > i_col_optval Then
			If optnum = IS0 Then
                ' Acts only when the value actually changes. For example, if the cell holds "1"
                ' and IS0 arrives, it becomes "0", formulas are recomputed from row 0, and the
                ' file is marked as edited. If it already holds "0", nothing is marked.
                If Trim(msfg1.TextMatrix(i_col_optind, i_col_optval)) <> "0" Then
                    msfg1.TextMatrix(i_col_optind, i_col_optval) = "0"
                    rowsel = 0
                    processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                    setflags_forfile_edit(False)
                    dataentered = True
                End If
            Else
                If Trim(msfg1.TextMatrix(i_col_optind, i_col_optval)) <> "1" Then
                    msfg1.TextMatrix(i_col_optind, i_col_optval) = "1"
                    rowsel = 0
                    processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                    setflags_forfile_edit(False)
                    dataentered = True
                End If
            End If
		End If
		msfg1.Redraw = temp_true
		Exit Sub
ErrHandler: 
		' Restores Redraw before logging, so an error does not leave the grid frozen.
		msfg1.Redraw = temp_true
		modFunction.msglog(Err.Description + Space(10) + "change_option", False, True)
	End Sub


	Private Sub lbltooltip_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbltooltip.Click
		On Error GoTo ErrHandler
		pictooltip.Visible = False
		lbltooltip.Visible = False
		' Hides the tooltip picture and label first, then calls lstsalaryitems_position with IS0
		' and the label.
		Call lstsalaryitems_position(IS0, lbltooltip)
		Exit Sub
ErrHandler: 
		modFunction.msglog(Err.Description + Space(10) + "lbltooltip_Click", False, True)
	End Sub
End Class
