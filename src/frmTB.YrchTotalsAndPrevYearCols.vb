Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
	Private Function CalcDepreciationYRCH() As Double
		'=======================================================================
		'Purpose  : depriciation on machinary is calculated for yrch from (9.2)
		'Called By: SetYRCHTotal
		'Return   : Total deprication on machinery and tools (1.50.02.01.02) from BP
		'=======================================================================
		
		Dim Total As Double
		Dim ctr As Integer
		Dim DepIndex, DepIndexOnMachineryInTools As String
		Dim CellValue As String
		
		On Error GoTo PROC_ERR
		
		DepIndex = Trim(ModProcessFormula.get_result_from_formula(frmmain.msfg1, (ModProcessFormula.GetGlobalConstantValue("DEPRECIATION_INDEXS"))))
		
		' DepIndexOnMachineryInTools is with new GlobalIndex - (online)
		DepIndexOnMachineryInTools = Trim(ModProcessFormula.get_result_from_formula(frmmain.msfg1, (ModProcessFormula.GetGlobalConstantValue("DEPRECIATION_ON_MACHINERY_INDEXS"))))
		

		Total = 0
		' Rows are read from 8 on only while column 11 holds a normal index. The first row that
		' does not ends the scan, so rows below it are never totalled.
		For ctr = 8 To MSFgTrialBal.Rows - 1
			If IsNormalIndex(Trim(MSFgTrialBal.TextMatrix(ctr, 11))) Then
				' Only rows flagged "N" in column 18, in either case, are counted.
				If UCase(Trim(MSFgTrialBal.TextMatrix(ctr, 18))) = "N" Then
					' From assessment year 2021, for a status other than "DOMESTIC COMPANY", rows
					' under the machinery and tools index are added to the general depreciation
					' index.
					If ay_First_part >= 2021 And select_status <> "DOMESTIC COMPANY" Then
						If Trim(MSFgTrialBal.TextMatrix(ctr, 15)) = DepIndex Or Trim(MSFgTrialBal.TextMatrix(ctr, 15)) = DepIndexOnMachineryInTools Then
							Total = Total + val_clear_coma(MSFgTrialBal.TextMatrix(ctr, 1))
						End If
					Else
						If Trim(MSFgTrialBal.TextMatrix(ctr, 15)) = DepIndex Then
							Total = Total + val_clear_coma(MSFgTrialBal.TextMatrix(ctr, 1))
						End If
					End If

				End If
			Else
				Exit For
			End If
		Next 
		
		CalcDepreciationYRCH = Total
		Exit Function
' The return value is never set on this path, so an error returns 0 rather than a partial total.
PROC_ERR: 
		CellValue = Err.Description & Space(10) & "CalcDepreciationYRCH"
		msglog(CellValue)
	End Function
	Private Function AccumDeprOnDisposedAssets() As Double
		On Error GoTo PROC_ERR
		Dim Total As Double
		Total = 0
		Dim cnt As Integer
		' Outside this year and status, the result is always 0.
		If ay_First_part >= 2021 And select_status <> "DOMESTIC COMPANY" Then
			' The scan runs upward, so the lowest "9.6" row wins. Its credit is taken as is, not
			' added to other rows.
			For cnt = (MSFgTrialBal.Rows - 1) To 8 Step -1
				If Trim(MSFgTrialBal.TextMatrix(cnt, 11)) = CStr(9) & ".6" Then
					Total = val_clear_coma(MSFgTrialBal.TextMatrix(cnt, 2))
					Exit For
				End If
			Next
		End If
		AccumDeprOnDisposedAssets = Total
		Exit Function
PROC_ERR:
		Dim tempErrName As String
		tempErrName = Err.Description & Space(10) & "AccumDeprOnDisposedAssets"
		msglog(tempErrName)
	End Function
	Private Function CalcInterestIndexTot() As Double
		'Purpose   : InterestIndex is calculated for yrch from (BEAISs) BEAIS IS DIVIDED BY 1.175
		
		'CALLED BY :SetYRCHTotal
		
		'RETURNS   : 1.175 DIVIDED BY INTEREST
		
		
		Dim Total As Double
		Dim ctr As Integer
		
		On Error GoTo PROC_ERR
		Total = 0
		' This has the same early stop as CalcDepreciationYRCH. Only debits of rows under index
		' "2.80.09.00.00.00" are summed, and no division is applied here.
		For ctr = 8 To MSFgTrialBal.Rows - 1
			If IsNormalIndex(Trim(MSFgTrialBal.TextMatrix(ctr, 11))) Then
				If Trim(MSFgTrialBal.TextMatrix(ctr, 15)) = "2.80.09.00.00.00" Then
					Total = Total + val_clear_coma(MSFgTrialBal.TextMatrix(ctr, 1))
				End If
			Else
				Exit For
			End If
		Next 
		
		CalcInterestIndexTot = Total
		Exit Function
PROC_ERR: 
		Dim tempErrName As String
		tempErrName = Err.Description & Space(10) & "CalcInterestIndexTot"
		msglog(tempErrName)
	End Function
	Private Sub OldTotalYRCH(ByRef msfGrid As AxwingridCAERPV1.Axwingrid)
		'//-- as by new hierachy but No assets of 392 index will get jumbles and happen to fall on 9.4 index hence this one is OK!!
		'Purpose     : Calculating  group total  (msfg1)
		'           : Total is calculated from different groups
		'Parameter   : Source MsfGrid (MsfGrid)
		
		'Called By   : Sub BS_PL_TOT_YRCH(MsfGrid As MSHFlexGrid)
		
		' CalculateTotal from current group
		'   find group level of parent group
		'   calculate total of each parent index
		'   write it under appropriate columns
		
		' Returns     : N/A
		
		Dim Difference As Double
		
		On Error GoTo PROC_ERR
		PLgrpTotal(msfGrid)
		Dim Credit As Double
		Dim Debit As Double
		Dim RowCount As Integer
		For RowCount = 8 To msfGrid.Rows - 1
			If IsNormalIndex(Trim(msfGrid.TextMatrix(RowCount, 11))) Then
				' Dots are counted by comparing lengths with and without them, and only indexes
				' with exactly one dot are summed. Example: "1.50" is counted, "1.50.02" is not.
				If Len(Trim(msfGrid.TextMatrix(RowCount, 11))) - Len(Replace(Trim(msfGrid.TextMatrix(RowCount, 11)), ".", "")) = 1 Then
					Debit = Debit + val_clear_coma(Trim(msfGrid.TextMatrix(RowCount, 1)))
					Credit = Credit + val_clear_coma(Trim(msfGrid.TextMatrix(RowCount, 2)))
				End If
			ElseIf check_condition_cdbl(8, Trim(msfGrid.TextMatrix(RowCount, 11)), "EQUAL") Then
				If Debit > 0 Then
					msfGrid.TextMatrix(RowCount, 1) = CheckForDecimal(Debit)
				Else
					msfGrid.TextMatrix(RowCount, 1) = ""
				End If
				If Credit > 0 Then
					msfGrid.TextMatrix(RowCount, 2) = CheckForDecimal(Credit)
				Else
					msfGrid.TextMatrix(RowCount, 2) = ""
				End If
			End If
		Next RowCount
		Dim TotalIndex As Integer
		TotalIndex = FindIndexInTB(msfGrid, "9.4")
		Difference = System.Math.Abs(Credit - Debit)
		
		If Difference <> 0 Then
			Difference = CheckForDecimal(Difference)
		End If
		
		'finding the difference between credit and debit
		If Difference <> 0 Then
			' The difference goes on the short side. With debit 1000 and credit 1250, the 9.4 row
			' gets 250 in the debit column and type "L".
			If Val(CStr(Debit)) < Val(CStr(Credit)) Then
				' An existing type in column 20 is kept, and "L" or "A" is only filled in when it
				' is blank.
				If msfGrid.TextMatrix(TotalIndex, 20) = "" Then msfGrid.TextMatrix(TotalIndex, 20) = "L"
				msfGrid.TextMatrix(TotalIndex, 1) = CheckForDecimal(Difference)
				msfGrid.TextMatrix(TotalIndex, 2) = ""
			ElseIf Val(CStr(Debit)) > Val(CStr(Credit)) Then 
				If msfGrid.TextMatrix(TotalIndex, 20) = "" Then msfGrid.TextMatrix(TotalIndex, 20) = "A"
				msfGrid.TextMatrix(TotalIndex, 2) = CheckForDecimal(Difference)
				msfGrid.TextMatrix(TotalIndex, 1) = ""
			End If
		Else
			msfGrid.TextMatrix(TotalIndex, 1) = ""
			msfGrid.TextMatrix(TotalIndex, 2) = ""
		End If
		HideDifferenceInTB(msfGrid, TotalIndex)
		Exit Sub
PROC_ERR: 
		Dim tempErrName As String
		tempErrName = Err.Description & Space(10) & "OldTotalYRCH"
		msglog(tempErrName)
	End Sub
	
	'TrialBal.chm::/htm/chap-20.12.htm
	Private Sub FindMoveRow(ByVal iRow As Integer, ByRef MoveToRow As Integer)
		'------------------------------------------------------------------------------
		'Purpose       : Find the First Non-Blank index in the Trial Bal
		
		'Called By     : Sub DeleteRetrvSupp
		
		'Paramenters   : iRow (Long)
		'              : MoveToRow (ByRef)
		'Returns       : N/A
		'------------------------------------------------------------------------------
		Dim ctr As Integer
		Dim str As String
		
		On Error GoTo PROC_ERR
		MoveToRow = -1
		
		' An index without a dot has no parent, so MoveToRow stays -1.
		If InStr(1, Trim(MSFgTrialBal.TextMatrix(iRow, 11)), ".") = 0 Then Exit Sub
		
		str = Mid(Trim(MSFgTrialBal.TextMatrix(iRow, 11)), 1, InStrRev(Trim(MSFgTrialBal.TextMatrix(iRow, 11)), ".") - 1)
		
		' The row at iRow is not tested. The scan returns the row before the first one whose index
		' does not start with the parent prefix plus a dot. Example: for "1.50.02" the prefix is
		' "1.50". MoveToRow stays -1 when the block runs to the last row.
		For ctr = iRow + 1 To MSFgTrialBal.Rows - 1
			If InStr(1, Trim(MSFgTrialBal.TextMatrix(ctr, 11)), str & ".") <> 1 Then
				MoveToRow = ctr - 1
				Exit For
			End If
		Next ctr
		
		Exit Sub
PROC_ERR: 
		Dim tempErrName As String
		tempErrName = Err.Description & Space(10) & "FindMoveRow"
		msglog(tempErrName)
	End Sub
	
	Private Sub mnuShowhideOldCol_Click()
		'---------------------------------------------------------------------
		'Purpose     : Sets or unsets the Show/Hide Old Column switch and
		'            : calls the ShowHidePY sub with an appropriate value
		
		'Called BY   : Menus mnuToolOptions, mnuShwHdOldCol
		'---------------------------------------------------------------------
		On Error GoTo PROC_ERR
		
		' A caption matching neither string, in any case, does nothing.
		If UCase(mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text) = UCase(ShowPYStr) Then
			Call ShowHidePY(True)
		ElseIf UCase(mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text) = UCase(HidePYStr) Then 
			Call ShowHidePY(False)
		End If
		
		Exit Sub
		
PROC_ERR: 
		Dim tempErrName As String
		tempErrName = Err.Description & Space(10) & "mnuShowhideOldCol_Click"
		msglog(tempErrName)
		
	End Sub
	Private Sub ShowHidePY(ByRef ShowFlag As Boolean, Optional ByRef FocusTop As Boolean = True)
		'---------------------------------------------------------------------
		'Purpose     : Hides or Shows the PY figures (pervious year column)
		'            : of the MsfgTrialBal Grid
		
		'Parameter   : ShowFlag - True Show PY Column
		'                       - False Hide PY Column
		
		'Called By   : Sub mnuShowHideOldCol_Click
		'---------------------------------------------------------------------
		
		Dim LATCHED As Boolean, RowNum As Integer
		
		On Error GoTo PROC_ERR
		
		'trap for acctool_selected instance got called here and
		'when DIPPY tool was selected the menubar got latched
		If Not mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Available Then Exit Sub
		
		If ShowFlag Then
			' The argument column is only rewritten when it is not marked ISEDITED "YES", so a
			' setting edited by hand is kept.
			If getArgColVal("ISEDITED", Trim(frmmain.msfg1.TextMatrix(1, 27))) <> "YES" Then Call updateArgumentCol((True))
			
			mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text = HidePYStr
			' The debit and credit columns take the widths of columns 8 and 9.
			MSFgTrialBal.ColWidth(1) = MSFgTrialBal.ColWidth(8)
			MSFgTrialBal.ColWidth(2) = MSFgTrialBal.ColWidth(9)
			
			If MSFgTrialBal.ColWidth(26) > 0 Then MSFgTrialBal.ColWidth(26) = 0
			'Setting MSFgTrialBal.Col Wdith as original width
			If MSFgTrialBal.ColWidth(4) > 0 Then mnuviewall_Click()
			
			MSFgTrialBal.ColWidth(10) = 0
		Else
			If getArgColVal("ISEDITED", Trim(frmmain.msfg1.TextMatrix(1, 27))) <> "YES" Then Call updateArgumentCol((False))
			mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text = ShowPYStr
			
			If MSFgTrialBal.ColWidth(4) > 0 Then
				Call ProcessHideFormula(MSFgTrialBal)
				MSFgTrialBal.ColWidth(4) = MSFgTrialBal.ColWidth(6)
				
				'Setting MSFgTrialBal.Col Wdith as original width
				MSFgTrialBal.ColWidth(6) = 0
			Else
				Call ProcessHideFormula(MSFgTrialBal)
			End If
		End If
		RowNum = FindIndexInTB(MSFgTrialBal, "9.4")
		Call HideDifferenceInTB(MSFgTrialBal, RowNum)
		' Redraw is saved and restored rather than set True, so a caller that had redraw off keeps
		' it off.
		LATCHED = MSFgTrialBal.Redraw
		MSFgTrialBal.Redraw = False
		If MSFgTrialBal.ColWidth(4) = 0 Then
			mnuviewall_Click()
		Else
			Call AddOrUnHideBlnkLed()
			mnuLdgr_Click()
		End If
		MSFgTrialBal.Redraw = LATCHED
		
		If FocusTop Then
			Call SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
			Call setFocusToTop()
		End If
		
		Exit Sub
		
PROC_ERR: 
		Dim tempErrName As String
		tempErrName = Err.Description & Space(10) & "ShowHidePY"
		msglog(tempErrName)
	End Sub
	
	Private Sub lblalt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblalt.Click
		' GetIndex runs before On Error, so a failure here is not logged by PROC_ERR.
		Dim Index As Integer = lblalt.GetIndex(eventSender)
		On Error GoTo PROC_ERR
		
		' Close works even while FraRepair or FraTlyImport is showing; every other shortcut is
		' blocked by them.
		If Index = 7 Then
			Call imgclosefile_Click()
			Exit Sub
		End If
		
		If FraRepair.Visible Or FraTlyImport.Visible Then Exit Sub
		
		Select Case Index
			Case 0
				Call frmTB_KeyDown(Me, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.S Or System.Windows.Forms.Keys.Control))
				
			Case 1
				Call frmTB_KeyDown(Me, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.E Or System.Windows.Forms.Keys.Control))
				
			Case 2
				Call frmTB_KeyDown(Me, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F Or System.Windows.Forms.Keys.Control))
				
			Case 3
				Call frmTB_KeyDown(Me, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.X Or System.Windows.Forms.Keys.Control))
				
			Case 4
				Call frmTB_KeyDown(Me, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.R Or System.Windows.Forms.Keys.Control))
				'Block copy
			Case 5
				' The shift value 2 is passed to the grid's own key handler for the block copy and
				' paste shortcuts.
				Call MSFgTrialBal_KeyDownEvent(MSFgTrialBal, New AxwingridCAERPV1.__wingrid_KeyDownEvent(Asc("C"), 2))
				'Block paste
			Case 6
				Call MSFgTrialBal_KeyDownEvent(MSFgTrialBal, New AxwingridCAERPV1.__wingrid_KeyDownEvent(Asc("V"), 2))
		End Select
		
Proc_Exit: 
		
		Exit Sub
		
PROC_ERR: 
		Dim tempErrName As String
		tempErrName = Err.Description & Space(10) & "lblAlt_Click"
		msglog(tempErrName)
		
	End Sub
	
	
	Private Function find_xmlColNum(ByRef str_name As Object) As Integer
		
		'Purpose        : returns column number of corresponding name

		'called_by      : Sub assign_xmldata

		'returns        :column number of corresponding name


		Dim colwise_ctr As Integer
		On Error GoTo PROC_ERR

		find_xmlColNum = 0

		Dim tot_count As Integer
		colwise_ctr = 0
		tot_count = 0

		For colwise_ctr = 1 To MsfgXmlRead.Rows - 1
			If UCase(Trim(MsfgXmlRead.TextMatrix(colwise_ctr, 0))) = UCase(Trim(str_name)) And UCase(Trim(MsfgXmlRead.TextMatrix(colwise_ctr, 6))) = "Y" Then
				tot_count = tot_count + 1
			End If
		Next

		' The result is the count of matching rows flagged "Y" plus 2, so no match gives 2 and
		' three matches give 5. Row 0 is skipped, and an error returns 0.
		find_xmlColNum = tot_count + 2

		Exit Function
PROC_ERR:
		Dim temPErrName As String
		temPErrName = Err.Description & Space(10) & "find_xmlColNum"
		msglog(temPErrName)
	End Function
	Private Sub RemoveBlankItems(ByRef Grp_start As Integer, ByRef Grp_end As Integer, Optional ByRef Invent As Boolean = False)
		
		'Purpose  : Removes the rows which crosses less that cost limit
		
		'Called by: filldatasub
		
		'Parameter: index of group header row, index of grp end row
		
		'Returns  : N/A
		
		'History  : 14 Oct 97
		'           Jan 07,00 - Modified To Accomodate For Inventories
		
		Dim AmtCol As Integer
		Dim Amt2Col As Integer
		Dim AmtCtr As Integer
		On Error GoTo PROC_ERR
		' The header row at Grp_start is never examined or removed.
		AmtCtr = Grp_start + 1
		If Not Invent Then
			AmtCol = getcolnum("<DSPCLDRAMTA>", msfgmainsdf, Grp_start)
			Amt2Col = getcolnum("<DSPCLCRAMTA>", msfgmainsdf, Grp_start)
			' Grp_end is ByRef and shrinks with each removal, so the caller gets the group's new
			' last row. Stepping AmtCtr back rechecks the row that moved up into the removed slot.
			' Example: rows 11 to 15 with 12 and 13 blank leave Grp_end at 13.
			Do While AmtCtr <= Grp_end
				If Trim(msfgmainsdf.TextMatrix(AmtCtr, AmtCol)) = "" And Trim(msfgmainsdf.TextMatrix(AmtCtr, Amt2Col)) = "" Then
					msfgmainsdf.RemoveItem(AmtCtr)
					Grp_end = Grp_end - 1
					AmtCtr = AmtCtr - 1
				End If
				
				AmtCtr = AmtCtr + 1
			Loop 
		Else
			AmtCol = getcolnum("<DSPCLAMTA>", msfgmainsdf, Grp_start)
			Do While AmtCtr <= Grp_end
				If Trim(msfgmainsdf.TextMatrix(AmtCtr, AmtCol)) = "" Then
					msfgmainsdf.RemoveItem(AmtCtr)
					Grp_end = Grp_end - 1
					AmtCtr = AmtCtr - 1
				End If
				
				AmtCtr = AmtCtr + 1
			Loop 
		End If
		
		Exit Sub
PROC_ERR: 
		Dim tempErrName As String
		tempErrName = Err.Description & Space(10) & "RemoveBlankItems"
		msglog(tempErrName)
	End Sub
	Private Sub MsfgBS_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgBS.Enter
		On Error GoTo PROC_ERR
		FraNarration.Visible = False
		
		Exit Sub
PROC_ERR: 
		Dim tempErrName As String
		tempErrName = Err.Description & Space(10) & "MsfgBS_GotFocus"
		msglog(tempErrName)
	End Sub
	Private Sub MsfgPL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgPL.Enter
		On Error GoTo PROC_ERR
		FraNarration.Visible = False
		
		Exit Sub
PROC_ERR: 
		Dim tempErrName As String
		tempErrName = Err.Description & Space(10) & "MsfgPL_GotFocus"
		msglog(tempErrName)
	End Sub
	Private Sub MsfgBS_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles MsfgBS.MouseDownEvent
		
		'**********************************************************************************
		'Purpose   : DRIVER FUNCTION FOR BALANCE SHEET
		
		'called by: This function is attached to MSFGBS
		'When a user CLICKS on the Balance Sheet screen
		
		' calls: Function CHECKMOUSERIGHTCONDITIONBSpL, mnuSignDet_Click_event
		
		' Input Arguments:COLUMN_WHICH_USER_HAS_CLICKED
		' ROW CONTAINING INFO ABOUT WHAT ROW HE HAS CLICKED
		
		'task  : to decide whether pop menu should appear or not because in group header level (gry)
		'       right appears only if contents are modifiable wwhich is checked in checkmouseright..
		
		
		Dim DespCol As Integer
		Dim TBIndxCol As Integer
		Dim ArgCol As Integer
		Dim SchCol As Integer
		
		On Error GoTo PROC_ERR
		FraNarration.Visible = False
		
		'//----------------------------DESIGN OF RIGHT MOUSE----------------------------
		
		If eventArgs.button = 2 Then
			' The clicked cell is made current before the check and the popup, so both work on the
			' cell under the pointer.
			MsfgBS.Col = MsfgBS.MouseCol
			MsfgBS.Row = MsfgBS.MouseRow
			' Only the two description columns, from two rows below the header row on, get the
			' menu. Any other right-click does nothing.
			If (MsfgBS.MouseCol = BSDespCol1 Or MsfgBS.MouseCol = BSDespCol2) And MsfgBS.Row >= getrownum("header", 0, MsfgBS) + 2 Then
				If MsfgBS.Col = BSDespCol1 Then
					TBIndxCol = BSTBIndexCol1
					SchCol = BSSchCol1
					ArgCol = BSArgCol1
					DespCol = BSDespCol1
				ElseIf MsfgBS.Col = BSDespCol2 Then 
					TBIndxCol = BSTBIndexCol2
					SchCol = BSSchCol2
					ArgCol = BSArgCol2
					DespCol = BSDespCol2
				End If
				CheckMouseRightConditionBSpL(MsfgBS, TBIndxCol, ArgCol, DespCol,  , (True), SchCol)
				ShowSubWindow = 0
				
				mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "ADJENTRY")).Visible = True
				mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "CUSTOMISE")).Visible = True
				mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SIGNDET")).Visible = True
				_mnuEditBsPlArray_4.Visible = True
				ShowPopupMenu(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y, Me, mnuEditBsPl)
				' ShowSubWindow is cleared before the popup and read once ShowPopupMenu returns,
				' so a menu handler that sets it to 1 gets the sign detail window opened here,
				' after the menu.
				If ShowSubWindow = 1 Then
					ShowSubWindow = 0
					mnuSignDet_Click_event()
				End If
			End If
		End If
		Exit Sub
		
PROC_ERR: 
		Dim tempErrName As String
		tempErrName = Err.Description & Space(10) & "MsfgBS_MouseDown"
		msglog(tempErrName)
		
	End Sub
End Class
