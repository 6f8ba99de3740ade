' Handles activation of the frmfbt form, either as the top-level window or, when childwinflag is
' True, from a subwindow or sub-subwindow. It sets shared flags, builds the MDI caption and
' applies form locking. It then reads layout settings packed into row 0 of the passed grid (column
' 10 for scroll type, 19 for frozen column and row, 20 and 27 for marker strings, 31 for column
' count) and hides, colours and scrolls rows to match. GST screens then restore the reconcile
' filter and run return and download status checks. Shared globals such as no_rwcl_chg, swLoading
' and show_msg_sw_open are set for the duration and cleared at the end, or in the error handler if
' any step fails.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports TelvaNix.modTB
Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' childwinflag True skips the once-only guard and every main-window-only step below. FirstTime
	''' 1 runs createAutoChildSubtables; FirstTime 0 runs qrmp_allsubtable_delete at the end. No
	''' return value is assigned.
	''' </summary>
	Public Function form_activate_event(ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef childwinflag As Boolean = False, Optional ByVal FirstTime As Byte = 0) As Object
		
		' Any runtime error jumps to the handler at the bottom, which resets flags and logs. There
		' is no Resume, so the remaining steps are skipped.
		On Error GoTo l_form_activate_event
		Dim sw_name As String
		Dim temp, res1, res_value As String
        Dim i, j As Integer
        Dim search_string As String
        Dim sw_caption, FileCaption As String
		Dim labelwidth As Integer
		Dim newfontsize, grantwidth, topval3, topval4 As Short
		Dim oldForm_val As String
		Dim tempstr As String
		Dim rowrcbp, colrcbp As Integer
		Dim combo_sw As Boolean
		Dim CRR As Byte
		Dim hidof As Boolean
		Dim lock_status As Byte
		Dim currentregion As Boolean
		Dim form_lock_status As Boolean
        Dim gridname, InitialValOfFile, CaptionYear, GSTMonthnoCaption As String
		Dim deductedmths, deductedmths2(), deductedmth As String
		Dim dummyDouble As Double
		Dim currentrow As Integer
		Dim currentcol As Integer
		Dim dum_redraw As Boolean
		Dim FilterString As String
		Dim trace_err As Double
        Dim changeRetStatus As Byte
        Dim ErrMsg As String

		' For top-level activation, frmfbtActivated works as a latch: once it is 1, later Activate
		' calls return at once until other code changes it. Child calls bypass the latch.
		If (childwinflag = False) Then
			If (frmfbtActivated = 1) Then
				Exit Function
			End If
			frmfbtActivated = 1
			CurActiveForm = "FRMFBT"
		End If
		
        ' swLoading stays 1 only while this method runs for assessment years from 2015 on. It is
        ' cleared near the end and in the error handler.
        If ay_First_part >= 2015 Then
            swLoading = 1
        End If
        ' no_rwcl_chg is raised while rows and columns are moved in code, and lowered again before
        ' the menu steps and in the handler.
        no_rwcl_chg = 1
        FormHide = False
        ' Each caption branch starts with the part of curfile after its last backslash, or a fixed
        ' title when curfile is blank. For example, "C:\data\abc.x" gives "abc.x". The year from
        ' frmmain.txtname(2) and the name from txtname(0), passed to NameWordWiseTrim with 30,
        ' follow.
        If special_sw_name = "FBR" Then
            Toolbar4.Visible = False
            If Trim(curfile) = "" Then
                sw_caption = "Welrezo - FBT - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
            Else
                sw_caption = Mid(curfile, InStrRev(curfile, "\") + 1) & " - FBT - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
            End If
        ElseIf special_sw_name = "92E" Then
            If ay_First_part < 2021 Then
                If Not childwinflag Then
                    ' The value read with the ±N± marker from row 0 column 20 is cut at its first
                    ' backslash and compared numerically. For example, "1005\a" gives 1005, which
                    ' is below 1110, so the EXPORT button is hidden.
                    res_value = GetOrSetArgValue(msfg.get_TextMatrix(0, 20), "±N±", "±N±", "", False, "")
                    If Trim(res_value) <> "" Then
                        If InStr(1, res_value, "\") > 0 Then
                            res_value = Mid(res_value, 1, InStr(1, res_value, "\") - 1)
                        End If
                        If Val(res_value) < Val("1110") Then
                            Toolbar1.Items.Item(toolbar_index(Toolbar1, "EXPORT")).Visible = False
                        End If
                    End If
                End If
            End If
            If subwindowcreatedflag = False Then
                Subwindow_SaveBatchNumber(msfg, dataentered, False)
            End If
            If Trim(curfile) = "" Then
                sw_caption = "Welrezo - Form 3CEB - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
            Else
                sw_caption = Mid(curfile, InStrRev(curfile, "\") + 1) & " - Form 3CEB - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
            End If
        Else
            If subwindowcreatedflag = False Then
                Subwindow_SaveBatchNumber(msfg, dataentered, False)
            End If
            If Trim(curfile) = "" Then
                If GST_Software = 1 Then
                    sw_caption = "Welrezo GST - " & Space(10) & "F.Y. : " & Trim(frmmain.txtname(2).Text) & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                Else
                    sw_caption = "Welrezo - Wealth Tax - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                End If
            Else
                If GST_Software = 1 Then
                    sw_caption = Mid(curfile, InStrRev(curfile, "\") + 1) & " - GST - " & Space(10) & "F.Y. : " & Trim(frmmain.txtname(2).Text) & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                Else
                    sw_caption = Mid(curfile, InStrRev(curfile, "\") + 1) & " - Wealth Tax - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                End If
            End If
            ' For a top-level GST window, the month picker is hidden when CMP-08 is among the
            ' forms. Otherwise the label shows the quarter caption if the GST_QUATER_IDENTITY
            ' formula evaluates to QUATERLY, else the current month formula result.
            If GST_Software = 1 Then
                If Not childwinflag Then
                    If FormIn_FormsTextbox("CMP-08", False, "") Then
                        picCmb.Visible = False
                        lbl_month.Visible = False
                    Else
                        If UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_QUATER_IDENTITY", "")))) = "QUATERLY" Then
                            lbl_month.Text = CaptionFor_Quartrperiod()
                        Else
                            lbl_month.Text = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
                        End If
                        picCmb.Image = ImageFromFile(curdir1 & "\icons\cmb3.ico")
                    End If
                End If
            End If
            ' The annual screen relabels the month prompt from its caption constant, and it is the
            ' only screen where the ANNUALRETURN toolbar item is disabled.
            If special_sw_name = "GSTANNUAL" Then
                CaptionYear = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", ""))))
                If CaptionYear = "GSTR-9/9C" Then
                    lbl_month.Text = "GSTR 1/3B - Select month"
                ElseIf CaptionYear = "GSTR-9A" Then
                    lbl_month.Text = "GSTR 4 - Select month"
                ElseIf CaptionYear = "GSTR-4" Then
                    lbl_month.Text = "CMP-08"
                    lbl_month.Visible = True
                End If
                Toolbar4.Items.Item(toolbar_index(Toolbar4, "ANNUALRETURN")).Enabled = False
            Else
                Toolbar4.Items.Item(toolbar_index(Toolbar4, "ANNUALRETURN")).Enabled = True
            End If
        End If
        MDIItax.Text = sw_caption
        ChangeMDIcaption()
        ' Non-GST windows and top-level GST windows lock with islocked when UnlockWithMsg returns
        ' False. A GST child locks only if form_lock_status is True after the call.
        If GST_Software <> 1 Then
            If (Not childwinflag) And UnlockWithMsg(Me, 0, True, False) = False Then
                lockform(Me, islocked)
            End If
        Else
            If Not childwinflag Then
                If UnlockWithMsg(Me, 0, True, False) = False Then
                    lockform(Me, islocked)
                End If
            Else
                If UnlockWithMsg(Me, 0, True, form_lock_status) = False Then
                    If form_lock_status = True Then
                        lockform(Me, True)
                    End If
                End If
            End If
        End If
        LockWindowUpdate(True)
        msfg.Visible = False
        If Not childwinflag Then
            Call frmfbt_Resize(Me, New System.EventArgs())
        End If
        ' At 8-bit colour depth or less, a fixed grid line colour is applied.
        If currentcolorbit <= 8 Then
            msfg.GridColor = System.Drawing.ColorTranslator.FromOle(11053224)
        End If
        If subwindowcreatedflag = False Or childwinflag = True Then
            Call ModFilter.SetColWidth(msfg, 0, "", False)
            ' The tooltip button shows only when the ±H± value in column 20 is positive. Its Tag
            ' takes the SWHLP string from column 27 when that marker is present.
            If Val(GetOrSetArgValue(UCase(msfg.get_TextMatrix(0, 20)), "±H±", "±H±", "", False, "")) > 0 Then
                cmdTooltip.Visible = True
                If InStr(1, msfg.get_TextMatrix(0, 27), "$%SWHLP$%", CompareMethod.Text) > 0 Then
                    temp = getSpaceColSpecialStringValues(msfg.get_TextMatrix(0, 27), "SWHLP", 0)
                    cmdTooltip.Tag = temp
                End If
            Else
                cmdTooltip.Visible = False
            End If
        End If
        ' The letters are tested in the order W, R, B, so a value such as "RW" yields "W". Column
        ' 10 with none of them gives "".
        If InStr(1, UCase(msfg.get_TextMatrix(0, 10)), "W") > 0 Then
            scrolltype = "W"
        ElseIf InStr(1, UCase(msfg.get_TextMatrix(0, 10)), "R") > 0 Then
            scrolltype = "R"
        ElseIf InStr(1, UCase(msfg.get_TextMatrix(0, 10)), "B") > 0 Then
            scrolltype = "B"
        Else
            scrolltype = ""
        End If
        ' Column 19 holds text like "\3\2": the number from character 2 up to the next backslash
        ' becomes lfcol, and the text after the last backslash becomes tprow. For "\3\2", lfcol is
        ' 3 and tprow is 2. A GST child sets FixedRows to 2, then tprow is lowered to 1.
        If InStr(1, msfg.get_TextMatrix(0, 19), "\") > 0 Then
            If IsNumeric(Mid(msfg.get_TextMatrix(0, 19), 2, InStr(2, msfg.get_TextMatrix(0, 19), "\") - 2)) Then
                lfcol = Mid(msfg.get_TextMatrix(0, 19), 2, InStr(2, msfg.get_TextMatrix(0, 19), "\") - 2)
            Else
                lfcol = 0
            End If
            If IsNumeric(Mid(msfg.get_TextMatrix(0, 19), InStrRev(msfg.get_TextMatrix(0, 19), "\") + 1)) Then
                tprow = Mid(msfg.get_TextMatrix(0, 19), InStrRev(msfg.get_TextMatrix(0, 19), "\") + 1)
                If GST_Software = 1 And inchildwindow Then
                    msfg.FixedRows = tprow
                End If
                If tprow > 0 Then
                    tprow -= 1
                End If
            Else
                tprow = 0
            End If
        Else
            lfcol = 0
            tprow = 0
        End If
        ' The count is the number before the first backslash in column 31, so "12\x" gives 12.
        ' With no backslash the Mid length is negative, which raises an error and sends control to
        ' the handler.
        totalsubwindowcolumns = Val(Trim(Mid(Trim(msfg.get_TextMatrix(0, 31)), 1, InStr(1, Trim(msfg.get_TextMatrix(0, 31)), "\") - 1)))
        traverseflag = True
        ' On the FBR screen, a "1" in msfg1 row 0 column 6 selects the consolidated option; any
        ' other value selects the industry option.
        If special_sw_name = "FBR" Then
            If Not childwinflag Then
                If Trim(msfg1.get_TextMatrix(0, 6)) = "1" Then
                    optconsolidated.Checked = True
                Else
                    optindustry.Checked = True
                End If
                msfg.Visible = False
            End If
        End If
        ' Once set, the batch save and the column width and tooltip setup are skipped on later
        ' top-level activations of this grid.
        subwindowcreatedflag = True
        Call setcombopic(msfg, False)
        Call showrowswhilefromulaprocess(msfg, 0, msfg.Rows - 1, False, False, False)
        ' Formula processing for SW_FLOW runs with Redraw off and show_msg_sw_open at 1, and
        ' Redraw is restored to its earlier value. The menu refresh then runs for GSTR1 and GSTR2.
        If GST_Software = 1 Then
            currentregion = msfg.Redraw
            msfg.Redraw = False
            If InStr(1, msfg.get_TextMatrix(0, 27), "$%SW_FLOW$%", CompareMethod.Text) > 0 Then
                show_msg_sw_open = 1
                processformulasub(msfg, 0, False)
                show_msg_sw_open = 0
            End If
            msfg.Redraw = currentregion
            For j = 1 To 2
                Call Papr_RTN_ChngsMnuBasdOnSts("GSTR" & CStr(j))
            Next j
            Call set_menusfor_quaterlypaymnt(Me)
            Call set_getoptions_ForGSTR3B()
        End If
        rowsel = 0 : colsel = 0
        ' xml_err_view values such as 1, 16 and 31 give a remainder of 1 and skip the height
        ' increase.
        If UCase(getGridname(msfg)) = UCase("msfg_fbt") And ((xml_err_view Mod 15) <> 1) Then
            IncreaseSubSubwindowHeight(msfg)
        End If
        expandshrinkedcolumns(msfg, 2, 2)
        If childwinflag Then
            ' called from sub subwindow also
            Call fraset(msfg)
        Else
            Dim flagval As Integer
            flagval = 0
            msfg1.Tag = ""
            msfg.Visible = False
            dum_redraw = msfg.Redraw
            msfg.Redraw = False
            ' Rows with a blank, "-" or "SUB" key in column 0 stay visible, and get the input
            ' colour when column 17 contains "+". Every other row is hidden with height 0, while
            ' msfg1.Tag keeps the largest number after a "+". For example, keys "A+3" and "B+7"
            ' leave Tag at 7; Tag starts as "", which Val reads as 0.
            For i = 0 To msfg.Rows - 1
                If Trim(msfg.get_TextMatrix(i, 0)) = "" Or msfg.get_TextMatrix(i, 0) = "-" Or msfg.get_TextMatrix(i, 0) = "SUB" Then
                    If InStr(1, msfg.get_TextMatrix(i, 17), "+") > 0 Then
                        Call inputcells_color_set_or_remove(msfg, i, "SET", False, True)
                    End If
                Else
                    If InStr(1, msfg.get_TextMatrix(i, 0), "+") > 0 Then
                        flagval = Val(Mid(msfg.get_TextMatrix(i, 0), InStr(1, msfg.get_TextMatrix(i, 0), "+") + 1))
                        If flagval > Val(msfg1.Tag) Then
                            msfg1.Tag = flagval
                        End If
                    End If
                    msfg.set_RowHeight(i, 0)
                End If
            Next i

            ' Empty rows are adjusted after the loop, before redraw is restored and the grid is
            ' shown.
            SetRowheightofEmptyRowInGrid(msfg)
            msfg.Redraw = dum_redraw
            msfg.Visible = True
        End If
        msfg.Visible = True
        ' GST grids scroll to the first non-fixed row; others scroll to row 0.
        If GST_Software = 1 Then
            msfg.TopRow = msfg.FixedRows
        Else
            msfg.TopRow = 0
        End If
        msfg.LeftCol = 0
        ' In a child window the input box moves to cell 0,0 of msfg_fbt. For GST, no_rwcl_chg is
        ' cleared during the combo and border refresh and then restored from CRR.
        If inchildwindow Then
            Call nextinputbox(msfg_fbt, txtinput, rowsel, colsel, False, False, False)
            If GST_Software = 1 Then
                CRR = no_rwcl_chg
                no_rwcl_chg = 0
                Call FlexRowCurCellComboPicSet(msfg_fbt, False)
                setborder4activecell(msfg_fbt, False)
                no_rwcl_chg = CRR
            End If
        Else
            ' Otherwise msfg1 is placed on its first row with a positive height, at column 1, and
            ' takes focus only if it is visible.
            For i = 0 To msfg.Rows - 1
                If msfg1.get_RowHeight(i) > 0 Then Exit For
            Next i
            currentregion = msfg.Redraw
            msfg.Redraw = False
            msfg1.Row = i
            msfg1.Col = 1
            msfg.Redraw = currentregion
            If msfg1.Visible = True Then
                msfg1.Focus()
            End If
        End If
        If GST_Software = 1 Then txtIgn.Text = ""
        pastecheck = ""
        pastestr = ""
        LockWindowUpdate(True)
        If GST_Software = 1 Then
            msfg.TopRow = msfg.FixedRows
        Else
            msfg.TopRow = 0
        End If
        pictooltip.Visible = False
        lbltooltip.Visible = False
        ' lfcoltoprow is recorded only when empty, as left column and top row joined by "!", for
        ' example "0!2".
        If lfcoltoprow = "" Then
            lfcoltoprow = msfg.LeftCol & "!" & msfg.TopRow
        End If
        ' In a child call, cell 0,0 of msfg_fbt is painted in the grid's back colour, hiding its
        ' text. The caller's current row and column are then restored.
        If childwinflag = True Then
            currentrow = msfg_fbt.Row
            currentcol = msfg_fbt.Col
            msfg_fbt.Row = 0
            msfg_fbt.Col = 0
            msfg.RowSel = 0
            msfg_fbt.CellForeColor = msfg_fbt.CtlBackColor
            no_rwcl_chg = 0
            msfg_fbt.Row = currentrow
            msfg_fbt.Col = currentcol
        End If
        no_rwcl_chg = False
        ' The CREATEBILLS menu is disabled here whenever it is disabled on frmmain. It is hidden
        ' outright when BigFirmLic is positive.
        If Not childwinflag Then
            If frmmain.mnumiscsub.item(CShort(menu_index((frmmain.mnumiscsub), "CREATEBILLS"))).Enabled = False Then
                mnumiscsub.item(CShort(menu_index(mnumiscsub, "CREATEBILLS"))).Enabled = False
            End If
            If BigFirmLic > 0 Then
                mnumiscsub.item(CShort(menu_index((mnumiscsub), "CREATEBILLS"))).Visible = False
            End If

            If FirstTime = 1 Then
                createAutoChildSubtables(msfg1)
            End If
            ' A "+" in column 17 of the selected main-grid row triggers the pending process.
            If InStr(1, frmmain.msfg1.get_TextMatrix(rowselmain, 17), "+") > 0 Then
                vc_pending_process()
            End If
            If ay_First_part >= 2015 Then
                rowsel = 0
                Call processformula(msfg, rowsel, False, False, False, False, False, False, "", 0)
                currentregion = msfg.Redraw
                msfg.Redraw = False
                msfg1.Col = 1
                msfg.Redraw = currentregion
            End If
            ' Values 1 and 3 call formGenCommon with mode 0, and values 2 and 4 with mode 1.
            ' Resetting to 0 makes the request run once.
            If SplSWGenRetFromMainWndw_4VC > 0 Then
                If SplSWGenRetFromMainWndw_4VC = 1 Or SplSWGenRetFromMainWndw_4VC = 3 Then
                    formGenCommon(0, "", -1, 0, True)
                ElseIf SplSWGenRetFromMainWndw_4VC = 2 Or SplSWGenRetFromMainWndw_4VC = 4 Then
                    formGenCommon(1, "", -1, 0, True)
                End If
                SplSWGenRetFromMainWndw_4VC = 0
            End If
            SetRowheightofEmptyRowInGrid(msfg)
        End If

        If ay_First_part >= 2015 Then
            swLoading = 0
        End If
        Dim NewSearchRowsID, SearchRowsID_3ceeheading, SearchRowsID_3ceeActualCriteria As String
        Dim searchcolidx, searchrowidx As Integer
        Dim rowsidx As Integer
        InitialValOfFile = ""

        ' Reconcile setup runs only when both RECONCILE_TBL and RECONCILE_BTN read YES. It is
        ' skipped during import modes 11 and 12, flgExcelImport 2, and xml_err_view 1 or 16.
        If GST_Software = 1 And childwinflag = True Then
            If InStr(1, Trim(msfg.get_TextMatrix(0, 27)), "$%IGNDIFF$%", CompareMethod.Text) > 0 Then txtIgn.Text = get_IgntaxDiff(msfg, 0, 0)
            If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg.get_TextMatrix(0, 27)), "RECONCILE_TBL", 0))) = "YES" And UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg.get_TextMatrix(0, 27)), "RECONCILE_BTN", 0))) = "YES" Then
                If importall <> 11 And importall <> 12 And flgExcelImport <> 2 Then
                    If xml_err_view <> 1 And xml_err_view <> 16 Then
                        searchrowidx = -1 : searchcolidx = -1
                        ' With the first option disabled, the combo jumps to its last item. The
                        ' combo is disabled while Text and SelectedIndex change, then its earlier
                        ' Enabled state is restored, and the last option is disabled.
                        If optReconcile.Item(0).Enabled = False Then
                            Dim EnabledFlag As Boolean = cmbreconcile.Enabled
                            cmbreconcile.Enabled = False
                            cmbreconcile.Text = cmbreconcile.Items.Item(cmbreconcile.Items.Count - 1).ToString
                            cmbreconcile.SelectedIndex = cmbreconcile.Items.Count - 1
                            Call ReconcileOptionSelect(0, True, "", -1, -1, True, 1)
                            cmbreconcile.Enabled = EnabledFlag
                            optReconcile(optReconcile.UBound).Enabled = False
                        Else

                            ' The filter comes from msfg_fbt row 0 column 6, falling back to the
                            ' default filter. MISMATCH is treated as PARTIALLY MATCHED.
                            FilterString = UCase(Trim(msfg_fbt.get_TextMatrix(0, 6)))
                            If FilterString = "" Then FilterString = UCase(Trim(default_filter_option(MSFGFilter, msfg1)))
                            If FilterString = "MISMATCH" Then FilterString = "PARTIALLY MATCHED"

                            ' With no filter, options are tried in order until
                            ' ReconcileOptionSelect returns a positive count; only the first
                            ' option is passed True.
                            If FilterString = "" Then
                                For j = optReconcile.LBound To optReconcile.UBound
                                    If ReconcileOptionSelect(j, IIf(j = 0, True, False), InitialValOfFile, searchrowidx, searchcolidx, False, 1) > 0 Then Exit For
                                Next j
                            Else

                                ' Option captions are matched excluding the last option. rowsidx
                                ' serves as a found flag of 1 here, and is then reused as the
                                ' combo item index.
                                rowsidx = -1
                                For j = optReconcile.LBound To optReconcile.UBound - 1
                                    If FilterString = UCase(Trim(optReconcile.Item(CShort(j)).Text)) Then
                                        Call ReconcileOptionSelect(j, True, InitialValOfFile, searchrowidx, searchcolidx, False, 1)
                                        rowsidx = 1
                                        Exit For
                                    End If
                                Next j

                                If rowsidx = -1 Then
                                    For rowsidx = 0 To cmbreconcile.Items.Count - 1
                                        If FilterString = UCase(Trim(cmbreconcile.Items(rowsidx))) Then
                                            Dim EnabledFlag As Boolean = cmbreconcile.Enabled
                                            cmbreconcile.Enabled = False
                                            cmbreconcile.Text = cmbreconcile.Items.Item(rowsidx).ToString
                                            cmbreconcile.SelectedIndex = rowsidx
                                            Call ReconcileOptionSelect(0, True, "", -1, -1, True, 1)
                                            cmbreconcile.Enabled = EnabledFlag
                                            Exit For
                                        End If
                                    Next rowsidx
                                End If

                            End If
                        End If
                    End If
                End If
                ' The light focus rectangle is used only for reconcile grids; other GST child
                ' grids get none.
                msfg_fbt.FocusRect = wingridCAERPV1.FlexFocusRectConstants.flexFocusLight

            Else
                msfg_fbt.FocusRect = wingridCAERPV1.FlexFocusRectConstants.flexFocusNone
            End If
        End If

        ' The two download checks run only if changeRetStatus is still 0 after the return status
        ' check. mass_web_get_import is reset to 0 afterwards.
        If GST_Software = 1 And childwinflag = False And Not importall = 8 Then
            If mass_web_get_import <> 1 Then
                GST_CheckAllRetstatus(changeRetStatus)

                If changeRetStatus = 0 Then
                    GST_CheckAllInvoice_Dwnlod()
                End If

                If changeRetStatus = 0 Then
                    GST_CheckAllInvoiceDwnlod_annualreturn()
                End If

                mass_web_get_import = 0
                Call check_and_update_gstr3berror(False)

            End If
            ' The year is the part of AssYear before its first hyphen, so "2017-18" gives "2017"
            ' and, with month JULY, triggers the due-date block.
            If UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", "")))) = "JULY" And Mid(AssYear, 1, InStr(1, AssYear, "-") - 1) = "2017" Then
                Call Block_GSTR1_BAsedOn_Duedate()
            End If
        End If

        ' The GSTR-3B error check reruns in a child window when no import is active and the row's
        ' column 14 reads 1.03.*.00.00.00, except when column 8 is 1.03.25.00.00.00.
        If GST_Software = 1 Then
            If childwinflag Then
                If importall = 0 And mass_web_get_import = 0 Then
                    If Me.msfg1.get_TextMatrix(rowselsub, 14) = "1.03.*.00.00.00" Then
                        If (Trim(Me.msfg1.get_TextMatrix(rowselsub, 8)) <> "1.03.25.00.00.00") Then
                            Call check_and_update_gstr3berror(True)
                        End If
                    End If
                End If
            End If
        End If

        ' Only a top-level activation with FirstTime 0 deletes the sub tables.
        If FirstTime = 0 AndAlso Not childwinflag Then
            qrmp_allsubtable_delete()
        End If
        Exit Function
' The handler clears the shared flags set above, logs the error text tagged with the method name,
' and makes the grid visible again.
l_form_activate_event: 
		qrmp_del_allsubtable = ""
		show_msg_sw_open = 0
		If ay_First_part >= 2015 Then
			swLoading = 0
		End If
        ErrMsg = Err.Description & Space(10) & "form_activate_event"
		Call msglog(ErrMsg, False, True)
		no_rwcl_chg = False
		msfg.Visible = True
	End Function
End Class
