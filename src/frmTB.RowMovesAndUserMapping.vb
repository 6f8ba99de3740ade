' Moves trial-balance grid rows, alone or as a group with their child lines, and keeps a side grid
' of user mappings from ledger rows to mapping-tree rows. MoveRowInGrid picks the rows and the
' direction of the move. For each row it calls CopyToAnotherRow, which inserts and fills a new
' row, then removes the source row. SaveUserMappingToGrid stores a row's name, group and columns
' 10 and 15 in MSFGUserMapping, and GetUserMappingFromGrid later matches a row against those
' entries. Every routine logs errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.ComponentModel
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
#Region "Common change for all Released Softwares"
	'October 28,2004-Updation of TB data for Addl Narration...

#End Region


	''' <summary>
	''' Inserts a blank row at ToRow before reading FromRow. A source at or below ToRow is therefore
	''' pushed down one row, so callers pass FromRow already incremented in that case.
	''' </summary>
	Private Sub CopyToAnotherRow(ByRef FromRow As Integer, ByRef ToRow As Integer, ByVal newindex As String, ByRef NewGroupName As String, ByRef SameGroup As Boolean, Optional ByRef BringAllCols As Boolean = False, Optional ByRef msfgTB2 As AxwingridCAERPV1.Axwingrid = Nothing)
		'modified for the changes in grid coloumn

		On Error GoTo ErrHandler
		Dim ctr As Integer
		Dim msfg1 As AxwingridCAERPV1.Axwingrid
		If msfgTB2 Is Nothing Then
			msfg1 = Me.MSFgTrialBal
		Else
			msfg1 = msfgTB2
		End If
		msfg1.AddItem("", ToRow)
		msfg1.set_RowHeight(ToRow, rowheight)
		Dim SameGroupAs As Boolean
		Dim leve As Integer
		Dim newindent As String

		' The level is the count of dots in the new index. For example, "2.3.1" gives leve 2 and
		' six spaces of indent. A column 18 value of "Y" marks a row that has child lines and adds
		' the "- " marker.
		leve = Len(newindex) - Len(Replace(newindex, ".", ""))
		If msfg1.get_TextMatrix(FromRow, 18) = "Y" Then
			newindent = Space(3 * leve) & "- "
		Else
			newindent = Space(3 * leve)
		End If
		' With BringAllCols False, only chosen columns are copied and column 21 is rebuilt. With
		' True, every column is copied as it stands.
		If BringAllCols = False Then
			msfg1.set_TextMatrix(ToRow, 11, newindex)
			msfg1.set_TextMatrix(ToRow, 3, newindent)
			msfg1.set_TextMatrix(ToRow, 4, msfg1.get_TextMatrix(FromRow, 4))
			' Column 3 holds the indent alone, and column 6 holds the indent followed by the name
			' from column 4.
			msfg1.set_TextMatrix(ToRow, 6, newindent & msfg1.get_TextMatrix(FromRow, 4))
			msfg1.set_TextMatrix(ToRow, 8, msfg1.get_TextMatrix(FromRow, 8))
			msfg1.set_TextMatrix(ToRow, 9, msfg1.get_TextMatrix(FromRow, 9))
			msfg1.set_TextMatrix(ToRow, 18, msfg1.get_TextMatrix(FromRow, 18))
			msfg1.set_TextMatrix(ToRow, 20, NewGroupName)
			' The group is written to column 20 first because find_nature reads it from ToRow.
			Call find_nature(msfg1.get_TextMatrix(ToRow, 20), ToRow, msfg1)
			msfg1.set_TextMatrix(ToRow, 2, msfg1.get_TextMatrix(FromRow, 2))
			msfg1.set_TextMatrix(ToRow, 1, msfg1.get_TextMatrix(FromRow, 1))
			msfg1.set_TextMatrix(ToRow, 24, msfg1.get_TextMatrix(FromRow, 24))
			msfg1.set_TextMatrix(ToRow, 25, msfg1.get_TextMatrix(FromRow, 25))

			' Column 21 is a list of "#KEY$value|" entries. NARRTEXT replaces the empty cell and
			' each later key is appended. Keys not read here are not carried to the new row.
			newindent = getArgColVal("NARRTEXT", msfg1.get_TextMatrix(FromRow, 21))
			If newindent <> "" Then
				msfg1.set_TextMatrix(ToRow, 21, "#NARRTEXT$" & newindent & "|")
			End If
			newindent = getArgColVal("NARROPT", msfg1.get_TextMatrix(FromRow, 21))
			If newindent <> "" Then
				msfg1.set_TextMatrix(ToRow, 21, msfg1.get_TextMatrix(ToRow, 21) & "#NARROPT$" & newindent & "|")
			End If
			newindent = getArgColVal(SCHCUSTNOPRINT, msfg1.get_TextMatrix(FromRow, 21))
			If newindent <> "" Then
				msfg1.set_TextMatrix(ToRow, 21, msfg1.get_TextMatrix(ToRow, 21) & "#SCHCUSTNOPRINT$" & newindent & "|")
			End If
			'October,14th 2008-To reflect the changes to Adjustment entry
			newindent = getArgColVal("DONTDELETE", msfg1.get_TextMatrix(FromRow, 21))
			If newindent <> "" Then
				msfg1.set_TextMatrix(ToRow, 21, msfg1.get_TextMatrix(ToRow, 21) & "#DONTDELETE$" & newindent & "|")
			End If
			'Dec 4th 2008-Show zero in Qty grid
			newindent = getArgColVal("SHOWZERO", msfg1.get_TextMatrix(FromRow, 21))
			If newindent <> "" Then
				msfg1.set_TextMatrix(ToRow, 21, msfg1.get_TextMatrix(ToRow, 21) & "#SHOWZERO$" & newindent & "|")
			End If
			' Only when the grid is not the trial balance itself, the source's column 11 index is
			' kept as ACTUALINDEX.
			If msfg1.Text <> MSFgTrialBal.Text Then
				msfg1.set_TextMatrix(ToRow, 21, msfg1.get_TextMatrix(ToRow, 21) & "#ACTUALINDEX$" & msfg1.get_TextMatrix(FromRow, 11) & "|")
			End If
			msfg1.set_TextMatrix(ToRow, 19, msfg1.get_TextMatrix(FromRow, 19))

			' The iscreated marker is copied as whole text, not as a key and value.
			If InStr(1, msfg1.get_TextMatrix(FromRow, 21), iscreated, CompareMethod.Text) > 0 Then  'The row created using mnuAppend_Click   etc
				msfg1.set_TextMatrix(ToRow, 21, msfg1.get_TextMatrix(ToRow, 21) & iscreated)
			End If

			newindent = getArgColVal("HIDEIFZERO", msfg1.get_TextMatrix(FromRow, 21))
			If newindent <> "" Then
				msfg1.set_TextMatrix(ToRow, 21, msfg1.get_TextMatrix(ToRow, 21) & "#HIDEIFZERO$" & newindent & "|")
			End If
			newindent = getArgColVal(ADJENTRYAMT, msfg1.get_TextMatrix(FromRow, 21))
			If newindent <> "" Then
				msfg1.set_TextMatrix(ToRow, 21, msfg1.get_TextMatrix(ToRow, 21) & "#ADJENTRYAMT$" & newindent & "|")
			End If

			'Aug 17 2010-Created for handling of Blank Group File
			newindent = getArgColVal("BLNKGRPLDGR", msfg1.get_TextMatrix(FromRow, 21))
			If newindent <> "" Then
				msfg1.set_TextMatrix(ToRow, 21, msfg1.get_TextMatrix(ToRow, 21) & "#BLNKGRPLDGR$" & newindent & "|")
			End If


			'May 21,2010-Added so as to handle moving of line from P&L to BS
			SameGroupAs = True
			If NewGroupName = "A" Or NewGroupName = "L" Then
				If msfg1.get_TextMatrix(FromRow, 20) = "A" Or msfg1.get_TextMatrix(FromRow, 20) = "L" Then
					SameGroupAs = False
				End If
			ElseIf NewGroupName = "I" Or NewGroupName = "E" Then
				If msfg1.get_TextMatrix(FromRow, 20) = "I" Or msfg1.get_TextMatrix(FromRow, 20) = "E" Then
					SameGroupAs = False
				End If
			End If
			If SameGroupAs = False Then

				If ConvertHorztoVertic = False Then
					' With ConvertHorztoVertic False, the source's column 10 must match the column
					' 10 of the new parent row (trimmed, case-insensitive). Otherwise the
					' classification columns below are not copied.
					If UCase(VB.Trim(msfg1.get_TextMatrix(GetParentRow(msfg1, ToRow, 8), 10))) <> UCase(VB.Trim(msfg1.get_TextMatrix(FromRow, 10))) Then
						SameGroupAs = True
					End If
				End If
				If SameGroupAs = False Then
					' Columns 22, 27, 10, 23 and 13–17 and the DEFAULT flag are kept only for a
					' move on the same side that passed the parent check.
					msfg1.set_TextMatrix(ToRow, 22, msfg1.get_TextMatrix(FromRow, 22))
					msfg1.set_TextMatrix(ToRow, 27, msfg1.get_TextMatrix(FromRow, 27))
					msfg1.set_TextMatrix(ToRow, 10, msfg1.get_TextMatrix(FromRow, 10))
					msfg1.set_TextMatrix(ToRow, 23, msfg1.get_TextMatrix(FromRow, 23))
					msfg1.set_TextMatrix(ToRow, 13, msfg1.get_TextMatrix(FromRow, 13))
					msfg1.set_TextMatrix(ToRow, 14, msfg1.get_TextMatrix(FromRow, 14))
					msfg1.set_TextMatrix(ToRow, 15, msfg1.get_TextMatrix(FromRow, 15))
					msfg1.set_TextMatrix(ToRow, 16, msfg1.get_TextMatrix(FromRow, 16))
					msfg1.set_TextMatrix(ToRow, 17, msfg1.get_TextMatrix(FromRow, 17))

					If InStr(1, msfg1.get_TextMatrix(FromRow, 21), "#DEFAULT$YES|", CompareMethod.Text) > 0 Then
						msfg1.set_TextMatrix(ToRow, 21, msfg1.get_TextMatrix(ToRow, 21) & "#DEFAULT$YES|")
					End If
				End If
				' AffectGP is carried for any move on the same side, even when the parent check
				' failed.
				newindent = getArgColVal(AffectGRP, msfg1.get_TextMatrix(FromRow, 21))
				If newindent <> "" Then
					msfg1.set_TextMatrix(ToRow, 21, msfg1.get_TextMatrix(ToRow, 21) & "#AffectGP$" & newindent & "|")
				End If
			End If
		Else
			'filling up entire defn of the row
			For ctr = 0 To msfg1.Cols - 1
				msfg1.set_TextMatrix(ToRow, ctr, msfg1.get_TextMatrix(FromRow, ctr))
			Next 
		End If
		' The SameGroup argument separately copies the group columns whatever the side check
		' found. Otherwise "XITR" is written to cell (5, 12) of frmmain.msfg1.
		If SameGroup Then
			msfg1.set_TextMatrix(ToRow, 10, msfg1.get_TextMatrix(FromRow, 10))
			msfg1.set_TextMatrix(ToRow, 23, msfg1.get_TextMatrix(FromRow, 23))
			msfg1.set_TextMatrix(ToRow, 15, msfg1.get_TextMatrix(FromRow, 15))
			msfg1.set_TextMatrix(ToRow, 16, msfg1.get_TextMatrix(FromRow, 16))
			msfg1.set_TextMatrix(ToRow, 17, msfg1.get_TextMatrix(FromRow, 17))
			'Line moved within the Grp...Otherwise pasted by grp.
			msfg1.set_TextMatrix(ToRow, 22, msfg1.get_TextMatrix(FromRow, 22))
			msfg1.set_TextMatrix(ToRow, 27, msfg1.get_TextMatrix(FromRow, 27))
		Else
			frmmain.msfg1.set_TextMatrix(5, 12, "XITR")
		End If
		' Column 26 is filled with the parent row's name only while that column is visible, and
		' LoadParentGrid is set to 1.
		If msfg1.get_ColWidth(26) > 0 Then

			LoadParentGrid = 1
			msfg1.set_TextMatrix(ToRow, 26, msfg1.get_TextMatrix(GetParentRow(msfg1, ToRow, 8), 4))
		End If
		If UCase(VB.Trim(getGridname(msfg1))) = "MSFGTRIALBAL" Then
			Dim x As Boolean
			' ExitRowColChange is saved and restored so trailbal_appearence cannot leave it
			' changed.
			x = ExitRowColChange
			trailbal_appearence(ToRow, False)
			ExitRowColChange = x
		End If

		' For the trial balance grid only, stock arguments are refilled and any ALTNAME is passed
		' to ReplaceLedgerAdjustEntry on the closing-entry grid.
		If getGridname(msfg1) = getGridname(MSFgTrialBal) Then
			FillStockArg(msfg1, ToRow, ToRow, False)
			If InStr(1, VB.Trim(msfg1.get_TextMatrix(ToRow, 21)), "#ALTNAME$", CompareMethod.Text) > 0 Then
				Call ReplaceLedgerAdjustEntry(MsfgClosingEntry, VB.Trim(msfg1.get_TextMatrix(ToRow, 4)), getArgColVal("ALTNAME", VB.Trim(msfg1.get_TextMatrix(ToRow, 21))), ToRow, True)
			End If
		End If
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "CopyToAnotherRow", False, True)

	End Sub

	''' <summary>
	''' A ToRow of 8 or less does nothing. Column 18 "N" moves one row, "Y" moves the row with its
	''' whole child block, and any other value is left in place.
	''' </summary>
	Private Function MoveRowInGrid(ByVal FromRow As Integer, ByVal ToRow As Integer, ByRef newindex As String, ByRef NewGroupName As String, ByRef SameGroup As Boolean, Optional ByRef BringAllCols As Boolean = False, Optional ByRef msfgTB2 As AxwingridCAERPV1.Axwingrid = Nothing) As Boolean
		'Breakline index was fixed bug in grouping the lines
		'Assuming the new index is that of parent where the line is put behind the last child line.
		'i.e current first sub line gets the parent index used by other lines in the group.
		'that is how it is updated in main form
		'this procedure is called in the update grid property
		On Error GoTo ErrHandler
		Dim n, sIndex As Integer
		Dim tmpstring As String
		Dim tmprow As String
		Dim msfg1 As AxwingridCAERPV1.Axwingrid
		If msfgTB2 Is Nothing Then
			msfg1 = Me.MSFgTrialBal
		Else
			msfg1 = msfgTB2
		End If
		'parent row should be first row of the item to be moved
		If ToRow <= 8 Then
		Else 'now that item has to be included in the group, its under 9 rows restrict haz to be a condition.
			'it should not be a parent row of a group in filling a parent item in another group
			If msfg1.get_TextMatrix(FromRow, 18) = "N" Then
				' Moving up, the insert pushes the source to FromRow+1, and the copy stays at
				' ToRow. Moving down, removing the source shifts the copy up. For example, FromRow
				' 10 and ToRow 15 leave the copy at row 14.
				If FromRow > ToRow Then
					FromRow = FromRow + 1
					'Since child lines are hidden, find change row function is from shelter rather than msfg1.Row
					Call CopyToAnotherRow(FromRow, ToRow, newindex, NewGroupName, SameGroup, BringAllCols, msfg1)
					msfg1.RemoveItem(FromRow)
					msfg1.Row = ToRow
				ElseIf FromRow < ToRow Then
					Call CopyToAnotherRow(FromRow, ToRow, newindex, NewGroupName, SameGroup, BringAllCols, msfg1)
					msfg1.RemoveItem(FromRow)
					msfg1.Row = ToRow - 1
				Else
					' At the same position the row is moved only if its index changes, which puts
					' it under another parent.
					If msfg1.get_TextMatrix(FromRow, 11) & "." <> newindex & "." Then
						'The user can be moving from one parent to another parent can be  anbefore the child
						FromRow = FromRow + 1
						Call CopyToAnotherRow(FromRow, ToRow, newindex, NewGroupName, SameGroup, BringAllCols, msfg1)
						msfg1.RemoveItem(FromRow)
						msfg1.Row = ToRow
					End If
				End If
			Else
				If msfg1.get_TextMatrix(FromRow, 18) = "Y" Then
					tmpstring = msfg1.get_TextMatrix(FromRow, 11) & "."
					sIndex = FromRow
					' Finds sIndex, the last row in the unbroken run whose index starts with the
					' parent index plus ".". For parent "3.2", rows "3.2.1" and "3.2.4" are
					' included, and "3.20" or "3.3" ends the run.
					For n = FromRow + 1 To msfg1.Rows - 1
						tmprow = msfg1.get_TextMatrix(n, 11)
						If tmpstring = Mid(tmprow, 1, Len(tmpstring)) Then
							sIndex = n
						Else
							Exit For
						End If
					Next n
					tmprow = msfg1.get_TextMatrix(FromRow, 11)
					n = FromRow
					Do While n <= sIndex
						tmpstring = msfg1.get_TextMatrix(n, 11)
						' Each row keeps the part of its index after the parent's index. For
						' example, moving "3.2" to "5" turns "3.2.1" into "5.1".
						tmpstring = Mid(tmpstring, Len(tmprow) + 1)
						' Moving up, each insert pushes the block down one, so FromRow+1 is the
						' next source row. ToRow also advances so the rows keep their order.
						If FromRow >= ToRow Then
							FromRow = FromRow + 1
							Call CopyToAnotherRow(FromRow, ToRow, newindex & tmpstring, NewGroupName, SameGroup, BringAllCols, msfg1)
							msfg1.RemoveItem(FromRow)
							ToRow = ToRow + 1
						ElseIf FromRow < ToRow Then
							' Moving down, the next source row slides into FromRow after each
							' removal. n and sIndex drop by one so the loop still covers every
							' row, and each insert at ToRow lands below the previous copy.
							Call CopyToAnotherRow(FromRow, ToRow, newindex & tmpstring, NewGroupName, SameGroup, BringAllCols, msfg1)
							msfg1.RemoveItem(FromRow)
							sIndex = sIndex - 1
							n = n - 1
						End If
						n = n + 1
					Loop
					If UCase(VB.Trim(getGridname(msfg1))) = UCase(VB.Trim("MSFgTrialBal")) Then
						' When the blank-group menu shows RemoveBlnkGrp_Cap, msfgcondn is cleared
						' and grouping is run again after the block moves.
						If mnuTbEditArray.Item(modTB.menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = RemoveBlnkGrp_Cap Then
							msfgcondn.Rows = 0
							mnuGrp_Click()
						End If
					End If
					Exit Function
				Else
					Exit Function
				End If
			End If
		End If 'If ToRow <= 8 Then
		Exit Function
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "MoveRowInGrid", False, True)

	End Function

	Private Sub mnuInsertGroupA_Click()
		On Error GoTo ErrHandler

		Dim LeadCode As String = ""
		' The insert runs only if AskMessageBeforeEdit allows editing the current cell. LeadCode
		' starts empty and is passed by reference.
		If AskMessageBeforeEdit((MSFgTrialBal.Row), (MSFgTrialBal.Col), LeadCode) = False Then
			Exit Sub
		End If

		TOInsertGroupA(MSFgTrialBal, False)
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "mnuInsertGroupA_Click", False, True)
	End Sub

	Private Sub mnuInsertGroupB_Click()
		On Error GoTo ErrHandler

		Dim LeadCode As String = ""


		If AskMessageBeforeEdit((MSFgTrialBal.Row), (MSFgTrialBal.Col), LeadCode) = False Then Exit Sub

		TOInsertGroupB(MSFgTrialBal, False)

		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "mnuInsertGroupB_Click", False, True)

	End Sub

	Private Sub mnuLockGroup_Click()
		On Error GoTo ErrHandler

		' Both branches show all rows. Only when the caption is not RemoveBlnkGrp_Cap are
		' msfgcondn cleared and grouping run again.
		If mnuTbEditArray.Item(modTB.menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = RemoveBlnkGrp_Cap Then
			mnuviewall_Click()
		Else
			mnuviewall_Click()
			msfgcondn.Rows = 0
			mnuGrp_Click()
		End If

		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "mnuLockGroup_Click", False, True)
	End Sub

	Private Sub mnuInsertSubGroupB_Click()
		On Error GoTo ErrHandler

		Dim LeadCode As String = ""

		If AskMessageBeforeEdit((MSFgTrialBal.Row), (MSFgTrialBal.Col), LeadCode) = False Then
			Exit Sub
		End If

		TOInsertSubGroupB(MSFgTrialBal, False)
		MSFgTrialBal.Focus()
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "mnuInsertSubGroupB_Click", False, True)
	End Sub


	Private Sub SaveUserMappingToGrid(ByRef TempRow As Integer)
		Dim AddedAlready As Boolean
		Dim ctr As Integer
		Dim trace As String
		Dim TmpQz As String
		Dim TmpTitle As String
		Dim TmpSub As String

		On Error GoTo ErrHandler

		' An empty mapping grid gets a header row 0 and six columns, so its entries start at row
		' 1.
		If MSFGUserMapping.Rows = 0 Then
			MSFGUserMapping.Rows = 1
			MSFGUserMapping.Cols = 6
		End If
		' The loop runs backward because RemoveItem shifts the later rows. Entries with a blank
		' name are dropped. For an entry with the same name, a Yes from MsgWelrezo removes it so a
		' new one is added, and any other answer keeps it and adds nothing.
		For ctr = MSFGUserMapping.Rows - 1 To 1 Step -1
			If VB.Trim(MSFGUserMapping.get_TextMatrix(ctr, 0)) <> "" Then
				'in case of line is found in the mapping remaining in the form after removing from the tree
				'May 23,2008-UPPER was Replaced by UCASE
				If UCase(VB.Trim(MSFgTrialBal.get_TextMatrix(TempRow, 4))) = UCase(VB.Trim(MSFGUserMapping.get_TextMatrix(ctr, 0))) Then
					TmpQz = "384"
					TmpTitle = "link1"
					TmpSub = MSFgTrialBal.get_TextMatrix(TempRow, 4)
					trace = ""
					If modTB.MsgWelrezo(TmpQz, TmpTitle, TmpSub, trace) = MsgBoxResult.Yes Then
						MSFGUserMapping.RemoveItem(ctr)
					Else
						AddedAlready = True
						Exit For
					End If
				End If
			Else
				MSFGUserMapping.RemoveItem(ctr)
			End If
		Next ctr

		If Not AddedAlready Then
			MSFGUserMapping.Rows = MSFGUserMapping.Rows + 1
			' Mapping columns 0 to 3 take the row's name (column 4), group (20), column 10 and
			' column 15.
			MSFGUserMapping.set_TextMatrix(MSFGUserMapping.Rows - 1, 0, MSFgTrialBal.get_TextMatrix(TempRow, 4))
			MSFGUserMapping.set_TextMatrix(MSFGUserMapping.Rows - 1, 1, MSFgTrialBal.get_TextMatrix(TempRow, 20))
			MSFGUserMapping.set_TextMatrix(MSFGUserMapping.Rows - 1, 2, MSFgTrialBal.get_TextMatrix(TempRow, 10))
			MSFGUserMapping.set_TextMatrix(MSFGUserMapping.Rows - 1, 3, MSFgTrialBal.get_TextMatrix(TempRow, 15))
		End If
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "SaveUserMappingToGrid", False, True)

	End Sub

	Private Function GetUserMappingFromGrid(ByRef Rowid As Integer, ByRef NoMaping As Boolean) As Integer
		'Returns the row no in the Trial Balance directory form
		Dim shortno As Integer
		Dim MSFgTemp As AxwingridCAERPV1.Axwingrid
		Dim MapRow As Integer
		Dim III As Integer
		On Error GoTo ErrHandler

		' Returns -1 unless a match is found with NoMaping True. Rows whose column 15 is already
		' set, or whose column 18 is "H", are skipped.
		GetUserMappingFromGrid = -1
		If VB.Trim(MSFgTrialBal.get_TextMatrix(Rowid, 15)) <> "" Then
			Exit Function
		End If

		If VB.Trim(MSFgTrialBal.get_TextMatrix(Rowid, 18)) = "H" Then
			Exit Function
		End If

		MSFgTemp = frmTBMap.MSFgTree
		' Row 1, column 6 of the tree grid holds the number of the column to compare. A value that
		' is not a number sends control to the handler, and the result stays -1.
		shortno = CShort(MSFgTemp.get_TextMatrix(1, 6)) 'long name

		For MapRow = 1 To MSFGUserMapping.Rows - 1
			' An entry must have column 4 set and match both name and group, trimmed and
			' case-insensitive. Every tree row whose chosen column equals the entry's column 3 is
			' handled. With NoMaping the last such row is returned, and otherwise each one is
			' applied through UpdateTBGrd with the entry's column 2.
			If VB.Trim(MSFGUserMapping.get_TextMatrix(MapRow, 4)) <> "" Then
				If UCase(VB.Trim(MSFgTrialBal.get_TextMatrix(Rowid, 4))) = UCase(VB.Trim(MSFGUserMapping.get_TextMatrix(MapRow, 0))) Then
					If UCase(VB.Trim(MSFgTrialBal.get_TextMatrix(Rowid, 20))) = UCase(VB.Trim(MSFGUserMapping.get_TextMatrix(MapRow, 1))) Then
						For III = 0 To MSFgTemp.Rows - 1
							If VB.Trim(MSFgTemp.get_TextMatrix(III, shortno)) = VB.Trim(MSFGUserMapping.get_TextMatrix(MapRow, 3)) Then 'Description
								If NoMaping Then
									GetUserMappingFromGrid = III
								Else
									Call UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, Rowid, MSFGUserMapping.get_TextMatrix(MapRow, 2), III, False, False, -1, False, False)
								End If
							End If
						Next III
					End If
				End If
			End If
		Next MapRow
		Exit Function
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "GetUserMappingFromGrid", False, True)
		Exit Function

	End Function

	Private Function InstrMatch(ByVal tempstring As String, ByRef TempFind As String) As Boolean
		Dim match() As String
		Dim ctr As Integer
		'non intelligent search
		On Error GoTo ErrHandler
		

		' Returns True only when TempFind holds exactly one "|". Splitting "a|b" with an added "|"
		' gives three parts, so UBound is 2.
		If InStr(1, TempFind, "|") = 0 Then
			Exit Function
		Else
			match = Split(TempFind & "|", "|")
			If UBound(match) <> 2 Then
				Exit Function
			End If
		End If

		' Both trimmed parts must occur in tempstring, ignoring case. For example, "cash|bank"
		' matches "Bank cash a/c". An empty part always matches, because InStr finds an empty
		' string at position 1.
		For ctr = 0 To UBound(match) - 1
			If InStr(1, tempstring, VB.Trim(match(ctr)), CompareMethod.Text) = 0 Then Exit Function
		Next ctr
		InstrMatch = True
		match = Nothing
		Exit Function
ErrHandler: 
				Call msglog(Err.Description & Space(10) & "InstrMatch", False, True)
	End Function
End Class
