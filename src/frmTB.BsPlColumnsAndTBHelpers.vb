' Helpers for the trial balance form that lay out the balance sheet, profit and loss and schedule
' grids and tidy grid rows before and after generation. SetColNumbersForBSPLGeneration fills the
' form-level column index fields, and later routines such as shiftFixedAssetSch read those fields,
' so it has to run before them. Argument tags are copied between grids as "#NAME$value|" fragments
' in one text cell. Rows from index 8 down are the working rows in every loop here. Each routine
' logs its error through msglog with its own name and does not rethrow, so a failing step returns
' its default value and the caller continues.
Imports AxwingridCAERPV1.wingridCAERPV1
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Picks one of three column layouts for the BS and PL grids. Vertical TB is one layout, and
	''' horizontal TB splits by ay_First_part. Each layout has two sides, suffixed 1 and 2. The
	''' schedule grid's column count and amount columns then follow the schedule style and level
	''' options.
	''' </summary>
	Private Sub SetColNumbersForBSPLGeneration()
		
		'Variable Declaration & Initialization
		On Error GoTo ErrHandler
		
		Dim SchStyle, SchLevel As String
		Dim PrevDrCol As Byte
		Dim PrevCrCol As Byte
		
		' SchStyle is upper-cased but not trimmed. SchLevel is trimmed and upper-cased at each
		' comparison instead.
		SchStyle = UCase(GetOptionsGridValue(OptGrdSchStyle))
		SchLevel = GetOptionsGridValue(OptGrdSchLevel)
		
		'If the type of TB is vertical then..
		If IsTBvertical Then
			' In the vertical layout, BS side 1 takes columns 1 to 8 and side 2 takes 9 to 16,
			' with the previous-year amount last on each side. PL has an extra prefix column, so
			' its sides are 1 to 9 and 10 to 18.
			BSPrevAmtCol1 = 8
			BSPrevAmtCol2 = 16
			BSDespCol1 = 1
			BSDespCol2 = 9
			BSTBIndexCol1 = 2
			BSTBIndexCol2 = 10
			BSArgCol1 = 3
			BSArgCol2 = 11
			BSOrgSchCol1 = 4
			BSOrgSchCol2 = 12
			BSSchCol1 = 5
			BSSchCol2 = 13
			BSAmtCol1 = 6
			BSAmtCol2 = 14
			BSMainamtCol1 = 7
			BSMainamtCol2 = 15
			
			PLPrevAmtCol1 = 9
			PLPrevAmtCol2 = 18
			PLPrefixCol1 = 1
			PLPrefixCol2 = 10
			PLDespCol1 = 2
			PLDespCol2 = 11
			PLTBIndexCol1 = 3
			PLTBIndexCol2 = 12
			PLArgCol1 = 4
			PLArgCol2 = 13
			PLOrgSchCol1 = 5
			PLOrgSchCol2 = 14
			PLSchCol1 = 6
			PLSchCol2 = 15
			PLAmtCol1 = 7
			PLAmtCol2 = 16
			PLMainamtCol1 = 8
			PLMainamtCol2 = 17

			' Schedule columns 0 to 4 hold the number, type, description and index, and amounts
			' start at 5. For example, separate columns with level Yes gives 11 columns: debit 5
			' and 6, credit 7 and 8, previous year 9 and 10.
			If SchStyle = "SEPARATE COLUMNS" Then
				If UCase(Trim(SchLevel)) = "YES" Then
					MsfgSch.Cols = 11
					SchDrCol1 = 5
					SchDrCol = 6
					SchCrCol1 = 7
					SchCrCol = 8
					PrevDrCol = 9
					PrevCrCol = 10
				ElseIf UCase(Trim(SchLevel)) = "NO" Then
					MsfgSch.Cols = 9
					SchDrCol = 5
					SchCrCol = 6
					PrevDrCol = 7
					PrevCrCol = 8
				End If
			ElseIf SchStyle = "SINGLE COLUMN" Then
				If UCase(Trim(SchLevel)) = "YES" Then
					MsfgSch.Cols = 9
					SchRsCol1 = 5
					SchRsCol = 6
					PrevDrCol = 7
					PrevCrCol = 8
				ElseIf UCase(Trim(SchLevel)) = "NO" Then
					MsfgSch.Cols = 8
					SchRsCol = 5
					PrevDrCol = 6
					PrevCrCol = 7
				End If
			End If
			
			' If neither the style nor the level matched, the Byte locals are still 0, so both
			' previous-year schedule columns become 0.
			PrevSchDrCol = PrevDrCol
			PrevSchCrCol = PrevCrCol
			
			SchNumCol = 0
			SchOrgNumCol = 1
			SchTypeCol = 2
			SchDespCol = 3
			SchTBIndexCol = 4
		Else
			' Horizontal TB. Outside the two ay_First_part values this test excludes, side 2 sits
			' one column further right than in the vertical layout, leaving a separator column
			' between the sides.
			If ay_First_part < 2023 Or ay_First_part > 2024 Then
				BSPrevAmtCol1 = 8
				BSPrevAmtCol2 = 17
				BSDespCol1 = 1
				BSDespCol2 = 10
				BSTBIndexCol1 = 2
				BSTBIndexCol2 = 11
				BSArgCol1 = 3
				BSArgCol2 = 12
				BSOrgSchCol1 = 4
				BSOrgSchCol2 = 13
				BSSchCol1 = 5
				BSSchCol2 = 14
				BSAmtCol1 = 6
				BSAmtCol2 = 15
				BSMainamtCol1 = 7
				BSMainamtCol2 = 16
				BSVerticalSeperatorCol = 9
				
				PLPrevAmtCol1 = 9
				PLPrevAmtCol2 = 19
				PLPrefixCol1 = 1
				PLPrefixCol2 = 11
				PLDespCol1 = 2
				PLDespCol2 = 12
				PLTBIndexCol1 = 3
				PLTBIndexCol2 = 13
				PLArgCol1 = 4
				PLArgCol2 = 14
				PLOrgSchCol1 = 5
				PLOrgSchCol2 = 15
				PLSchCol1 = 6
				PLSchCol2 = 16
				PLAmtCol1 = 7
				PLAmtCol2 = 17
				PLMainamtCol1 = 8
				PLMainamtCol2 = 18
				PLVerticalSeperatorCol = 10
				
				' Unlike the vertical branch, an unmatched style or level here leaves PrevSchDrCol
				' and PrevSchCrCol at whatever they held before.
				If SchStyle = "SEPARATE COLUMNS" Then
                    If UCase(Trim(SchLevel)) = "YES" Then
                        MsfgSch.Cols = 11
                        SchDrCol1 = 5
                        SchDrCol = 6
                        SchCrCol1 = 7
                        SchCrCol = 8
                        PrevSchDrCol = 9
                        PrevSchCrCol = 10
                    ElseIf UCase(Trim(SchLevel)) = "NO" Then
                        MsfgSch.Cols = 9
                        SchDrCol = 5
                        SchCrCol = 6
                        PrevSchDrCol = 7
                        PrevSchCrCol = 8
                    End If
                ElseIf SchStyle = "SINGLE COLUMN" Then
                    If UCase(Trim(SchLevel)) = "YES" Then
                        MsfgSch.Cols = 9
                        SchRsCol1 = 5
                        SchRsCol = 6
                        PrevSchDrCol = 7
                        PrevSchCrCol = 8
                    ElseIf UCase(Trim(SchLevel)) = "NO" Then
                        MsfgSch.Cols = 8
                        SchRsCol = 5
                        PrevSchDrCol = 6
                        PrevSchCrCol = 7
                    End If
                End If
                
                SchNumCol = 0
                SchOrgNumCol = 1
                SchTypeCol = 2
                SchDespCol = 3
                SchTBIndexCol = 4
            Else
                ' Here the previous-year amount comes first on each side, so the other BS and PL
                ' columns move one place to the right.
                BSPrevAmtCol1 = 1
                BSPrevAmtCol2 = 9
                BSDespCol1 = 2
                BSDespCol2 = 10
                BSTBIndexCol1 = 3
                BSTBIndexCol2 = 11
                BSArgCol1 = 4
                BSArgCol2 = 12
                BSOrgSchCol1 = 5
                BSOrgSchCol2 = 13
                BSSchCol1 = 6
                BSSchCol2 = 14
                BSAmtCol1 = 7
                BSAmtCol2 = 15
                BSMainamtCol1 = 8
                BSMainamtCol2 = 16
                
                PLPrevAmtCol1 = 1
                PLPrevAmtCol2 = 10
                PLPrefixCol1 = 2
                PLPrefixCol2 = 11
                PLDespCol1 = 3
                PLDespCol2 = 12
                PLTBIndexCol1 = 4
                PLTBIndexCol2 = 13
                PLArgCol1 = 5
                PLArgCol2 = 14
                PLOrgSchCol1 = 6
                PLOrgSchCol2 = 15
                PLSchCol1 = 7
                PLSchCol2 = 16
                PLAmtCol1 = 8
                PLAmtCol2 = 17
                PLMainamtCol1 = 9
                PLMainamtCol2 = 18
                ' Schedule columns 0 and 1 hold the previous-year figures and the number-to-index
                ' columns move to 2 to 6, so amounts start at 7. For example, single column with
                ' level No gives 8 columns, with the result in column 7.
                If SchStyle = "SEPARATE COLUMNS" Then
                    If UCase(Trim(SchLevel)) = "YES" Then
                        MsfgSch.Cols = 11
                        SchDrCol1 = 7
                        SchDrCol = 8
                        SchCrCol1 = 9
                        SchCrCol = 10
                    ElseIf UCase(Trim(SchLevel)) = "NO" Then
                        MsfgSch.Cols = 9
                        SchDrCol = 7
                        SchCrCol = 8
                    End If
                ElseIf SchStyle = "SINGLE COLUMN" Then
                    If UCase(Trim(SchLevel)) = "YES" Then
                        MsfgSch.Cols = 9
                        SchRsCol1 = 7
                        SchRsCol = 8
                    ElseIf UCase(Trim(SchLevel)) = "NO" Then
                        MsfgSch.Cols = 8
                        SchRsCol = 7
                    End If
                End If
                
                PrevSchDrCol = 0
                PrevSchCrCol = 1
                
                SchNumCol = 2
				SchOrgNumCol = 3
				SchTypeCol = 4
				SchDespCol = 5
				SchTBIndexCol = 6
			End If
		End If
		
		Exit Sub
		
ErrHandler: 
		' Fields assigned before an error keep their new values, and the rest keep their old ones.
		Call msglog(Err.Description & Space(10) & "SetColNumbersForBSPLGeneration", False, True)
	End Sub
	
	Private Sub CallCheckAndAddArgumentsToBS(ByRef SourceGrid As AxwingridCAERPV1.Axwingrid, ByRef DestGrid As AxwingridCAERPV1.Axwingrid, ByRef SourceRow As Integer, ByRef SourceArgCol As Integer, ByRef DestRow As Integer, ByRef DestArgCol As Integer)
		'Purpose        :This function calls check and add arguments function.
		
		'Variable declaration start
		On Error GoTo ErrHandler
		
		' Each argument found in the source is appended to the end of the destination cell. The
		' destination order therefore follows this call sequence for the arguments that are
		' present.
		Call CallCheckAndAddArguments(AvoidTotalArg, SourceGrid, DestGrid, SourceRow, SourceArgCol, DestRow, DestArgCol)
		Call CallCheckAndAddArguments("NEGATE", SourceGrid, DestGrid, SourceRow, SourceArgCol, DestRow, DestArgCol)
		Call CallCheckAndAddArguments("TOTALINNEWROW", SourceGrid, DestGrid, SourceRow, SourceArgCol, DestRow, DestArgCol)
		Call CallCheckAndAddArguments("AVOIDAMTINTOTAL", SourceGrid, DestGrid, SourceRow, SourceArgCol, DestRow, DestArgCol)
		Call CallCheckAndAddArguments("SPLINDX", SourceGrid, DestGrid, SourceRow, SourceArgCol, DestRow, DestArgCol)
		Call CallCheckAndAddArguments("ACTUALINDEX", SourceGrid, DestGrid, SourceRow, SourceArgCol, DestRow, DestArgCol)
		Call CallCheckAndAddArguments("ADDBLNKLED", SourceGrid, DestGrid, SourceRow, SourceArgCol, DestRow, DestArgCol)
		Call CallCheckAndAddArguments("INLINE", SourceGrid, DestGrid, SourceRow, SourceArgCol, DestRow, DestArgCol)

		
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "CallCheckAndAddArgumentsToBS", False, True)
	End Sub
	
	''' <summary>
	''' Copies one named argument from a source cell to a destination cell. Any existing fragment
	''' for that name is replaced, and all other fragments are left as they are.
	''' </summary>
	Private Sub CallCheckAndAddArguments(ByRef argument As String, ByRef SourceGrid As AxwingridCAERPV1.Axwingrid, ByRef DestGrid As AxwingridCAERPV1.Axwingrid, ByRef SourceRow As Integer, ByRef SourceArgCol As Integer, ByRef DestRow As Integer, ByRef DestArgCol As Integer)
		'Purpose        :This function calls check and add an argument in destination grid.
		
		'Variable declaration start
		On Error GoTo ErrHandler
		
		Dim SourceArgValue As String
		Dim DestStr, DestArgValue As String
		
		SourceArgValue = getArgColVal(argument, SourceGrid.TextMatrix(SourceRow, SourceArgCol))
		' An empty source value leaves the destination untouched, so a missing argument never
		' blanks an existing one.
		If SourceArgValue <> "" Then
			DestArgValue = getArgColVal(argument, DestGrid.TextMatrix(DestRow, DestArgCol))
			' Removes the old fragment, matching case-insensitively, before appending the new one,
			' so the name appears once. For example, if the destination holds
			' "#NEGATE$N|#INLINE$1|" and the source value is "Y", the result is
			' "#INLINE$1|#NEGATE$Y|".
			DestGrid.TextMatrix(DestRow, DestArgCol) = Replace(DestGrid.TextMatrix(DestRow, DestArgCol), "#" & argument & "$" & DestArgValue & "|", "", 1, -1, CompareMethod.Text)
			DestGrid.TextMatrix(DestRow, DestArgCol) = DestGrid.TextMatrix(DestRow, DestArgCol) & "#" & argument & "$" & SourceArgValue & "|"
		End If
		
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "CallCheckAndAddArguments", False, True)
	End Sub
	
	Private Function ISPrevYrValuesVisible() As Boolean
		On Error GoTo ErrHandler
		' Returns True only when the menu caption equals HidePYStr. Any other caption, or an
		' error, returns False.
		If mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text = HidePYStr Then
			ISPrevYrValuesVisible = True
		End If
		Exit Function
		
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "ISPrevYrValuesVisible", False, True)
	End Function
	
	Private Sub HideDifferenceInTB(ByRef msfgTBTotal As AxwingridCAERPV1.Axwingrid, ByRef DifferenceInTBRowNum As Integer)
		On Error GoTo ErrHandler
		Dim IsAnyFigureInTBDifference As Boolean
		
		' Columns 8 and 9 are always checked. Columns 1 and 2 count only while previous-year
		' figures are visible.
		If msfgTBTotal.TextMatrix(DifferenceInTBRowNum, 8) <> "" Or msfgTBTotal.TextMatrix(DifferenceInTBRowNum, 9) <> "" Then
			IsAnyFigureInTBDifference = True
		End If
		
		If ISPrevYrValuesVisible = True And IsAnyFigureInTBDifference = False Then
			If msfgTBTotal.TextMatrix(DifferenceInTBRowNum, 1) <> "" Or Trim(msfgTBTotal.TextMatrix(DifferenceInTBRowNum, 2)) <> "" Then
				IsAnyFigureInTBDifference = True
			End If
		End If
		
		' Both branches hide the row. The empty case first resets the fore colour of the whole row
		' to black (OLE colour 0) by selecting from column 0 to the last column. The other case
		' reapplies trailbal_appearence after hiding.
		If IsAnyFigureInTBDifference = False Then
			msfgTBTotal.Row = DifferenceInTBRowNum
			msfgTBTotal.Col = 0
			msfgTBTotal.ColSel = msfgTBTotal.Cols - 1
			msfgTBTotal.CellForeColor = System.Drawing.ColorTranslator.FromOle(0)
			HideRow(msfgTBTotal, DifferenceInTBRowNum)
		Else
			HideRow(msfgTBTotal, DifferenceInTBRowNum)
			trailbal_appearence(DifferenceInTBRowNum, False)
		End If
		
		Exit Sub
		
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "HideDifferenceInTB", False, True)
	End Sub
	
	Public Function GetMnuCaptionWithoutAmp(ByVal MnuCaption As String) As String
		
		On Error GoTo ErrHandler
		GetMnuCaptionWithoutAmp = MnuCaption
		' A doubled ampersand is parked in a placeholder so it survives the removal of single
		' ones. For example, "Save && E&xit" becomes "Save & Exit".
		GetMnuCaptionWithoutAmp = Replace(GetMnuCaptionWithoutAmp, "&&", "*#$*#$")
		GetMnuCaptionWithoutAmp = Replace(GetMnuCaptionWithoutAmp, "&", "")
		GetMnuCaptionWithoutAmp = Replace(GetMnuCaptionWithoutAmp, "*#$*#$", "&")
		Exit Function
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "GetMnuCaptionWithoutAmp", False, True)
	End Function
	
	Private Function removeNonApplicableRows(ByVal toMapGrdChr As String, ByVal BStypeChr As String, ByVal msfGrd As AxwingridCAERPV1.Axwingrid) As Boolean
		
		'Purpose      : To remove the rows from new BS/PL grid where there is no tb index, using tobe map chr and bs type
		
		On Error GoTo ErrHandler
		
		'Variable declaration start
		Dim rowIndex, colIndexBStype, colIndexToMapGrd, colIndexStatus As Integer
		
		colIndexToMapGrd = getcolnum("ToMapGrid", msfGrd, 0, "", False)
		colIndexBStype = getcolnum("BSType", msfGrd, 0, "", False)
		colIndexStatus = getcolnum("Status", msfGrd, 0, "", False)
		
		' After RemoveItem the next row moves up into rowIndex, so the index advances only when a
		' row is kept. Rows above 8 are never removed.
		rowIndex = 8
		Do While rowIndex <= msfGrd.Rows - 1
			' A row is removed if any active filter fails, and an empty filter character is
			' skipped. ToMapGrid and BSType are wrapped in commas for whole-item matching: "V2,H"
			' becomes ",V2,H," and contains ",H,". A blank BSType or a Status of "%" keeps the
			' row, and Status uses a plain substring match.
			If (toMapGrdChr <> "" And InStr(1, "," & msfGrd.TextMatrix(rowIndex, colIndexToMapGrd) & ",", "," & toMapGrdChr & ",", vbTextCompare) <= 0) Or (BStypeChr <> "" And InStr(1, "," & msfGrd.TextMatrix(rowIndex, colIndexBStype) & ",", "," & BStypeChr & ",", vbTextCompare) <= 0 And Trim(msfGrd.TextMatrix(rowIndex, colIndexBStype)) <> "") Or (CurStatus_Char <> "" And InStr(1, msfGrd.TextMatrix(rowIndex, colIndexStatus), CurStatus_Char, vbTextCompare) <= 0 And Trim(msfGrd.TextMatrix(rowIndex, colIndexStatus)) <> "%") Then
				msfGrd.RemoveItem(rowIndex)
			Else
				rowIndex = rowIndex + 1
			End If
		Loop
		
		' True only after the whole loop finishes. After a logged error the function returns
		' False.
		removeNonApplicableRows = True
		Exit Function
		
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "removeNonApplicableRows", False, True)
	End Function
	
	Private Function getCurBStype() As String
		
		On Error GoTo ErrHandler
		
		If IsTBvertical Then
			getCurBStype = "V2"
		Else
			getCurBStype = "H"
		End If
		Exit Function
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "getCurBStype", False, True)
	End Function
	
	Private Function getTotalRowTB(ByRef msfgTB As AxwingridCAERPV1.Axwingrid) As Integer
		
		'Purpose      : To get the total row index of TB
		
		'Variable declaration start
		Dim TBRow As Integer
		On Error GoTo ErrHandler
		
		' Scans bottom-up, so the lowest matching row from row 8 down is returned. If no row
		' matches, the result is 0.
		For TBRow = msfgTB.Rows - 1 To 8 Step -1
			If Trim(msfgTB.TextMatrix(TBRow, 11)) = CStr(8) Then
				getTotalRowTB = TBRow
				Exit Function
			End If
		Next TBRow
		
		Exit Function
		
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "getTotalRowTB", False, True)
	End Function
	
	Private Sub shiftFixedAssetSch()
		'**************************************************************************************************************************
		'Purpose    : This function shifts Fixed assets schedule from Fixed Assets sub heading to Net Block.
		'Parameters : None
		'Returns    : None
		'Date       : 03 Jun 2016
		'Calls      : getrownum
		'**************************************************************************************************************************
		On Error GoTo ErrHandler
		Dim headerRow1, FixedAssetRow, nbRow, j, i As Integer
		
		' The search starts two rows under the header row. Only the first FIXED ASSETS row and the
		' first NET BLOCK row after it are used. Both schedule columns move up and the originals
		' are cleared, then the moved schedule cell is made bold and centred.
		headerRow1 = getrownum("header", 0, Me.MsfgBS, 1)
		For nbRow = headerRow1 + 2 To Me.MsfgBS.Rows - 1
			If (getCurBStype = "V2" Or getCurBStype = "H") And UCase(Trim(Me.MsfgBS.TextMatrix(nbRow, BSDespCol1))) = "FIXED ASSETS" Then
				FixedAssetRow = nbRow
				For j = nbRow + 1 To Me.MsfgBS.Rows - 1
					If UCase(Trim(Me.MsfgBS.TextMatrix(j, BSDespCol1))) = "NET BLOCK" Then
						Me.MsfgBS.TextMatrix(FixedAssetRow, BSOrgSchCol1) = Me.MsfgBS.TextMatrix(j, BSOrgSchCol1)
						Me.MsfgBS.TextMatrix(FixedAssetRow, BSSchCol1) = Me.MsfgBS.TextMatrix(j, BSSchCol1)
						Me.MsfgBS.TextMatrix(j, BSOrgSchCol1) = ""
						Me.MsfgBS.TextMatrix(j, BSSchCol1) = ""
						Me.MsfgBS.Row = FixedAssetRow
						Me.MsfgBS.Col = BSSchCol1
						Me.MsfgBS.CellFontBold = True
						Me.MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
						Exit For
					End If
				Next
				Exit For
			End If
		Next
		Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "shiftFixedAssetSch", False, True)
	End Sub
	
	Private Sub DefaultSettingsForVerticalTB()
		'**************************************************************************************************************************
		'Purpose    : This function default settings in inter option grid for Trail balance option grid.
		'Parameters : None
		'Returns    : None
		'Date       : 03 Aug 2020 - for ay 2021-22 it was by default to vertical trail balance.
		'**************************************************************************************************************************
		On Error GoTo ErrHandler
		


        ' Newer years write the TB_VERTICAL option as Yes. Earlier years write TB_FORMAT as
        ' Vertical and are the only case that clears IsSettingsTemp.
        If ay_First_part >= 2024 Then '[FY 2024-25] Trail Balance Change
            Call GetCurSetting(frmmain.MsfgInter(0), "TB_VERTICAL", 2, True, "Yes", False)
        Else
            Call GetCurSetting(frmmain.MsfgInter(0), "TB_FORMAT", 2, True, "Vertical", False)
            IsSettingsTemp = False
        End If
			

		
		' In both cases, the previous-year print and view options are then set to Yes.
		Call GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrPrint, 2, True, "Yes", False)
		Call GetCurSetting(frmmain.MsfgInter(0), OptGrdPrevYrView, 2, True, "Yes", False)
		
		
		Exit Sub
        
ErrHandler:
        Call msglog(Err.Description & Space(10) & "DefaultSettingsForVerticalTB", False, True)
	End Sub
	
	Private Function GetHeaderName(ByVal GrpNat As String) As String
		'Purpose    : To get the header name of a group nature
		
		GetHeaderName = ""
		On Error GoTo ErrHandler
		
		' Matching is exact and case-sensitive. Any other code, including lowercase letters,
		' returns "".
		If GrpNat = "A" Then
			GetHeaderName = "Assets"
			Exit Function
		ElseIf GrpNat = "L" Then 
			GetHeaderName = "Liabilities"
			Exit Function
		ElseIf GrpNat = "I" Then 
			GetHeaderName = "Income"
			Exit Function
		ElseIf GrpNat = "E" Then 
            GetHeaderName = "Expenses"
            Exit Function
        End If

        Exit Function

ErrHandler:
        Call msglog(Err.Description & Space(10) & "GetHeaderName", False, True)
	End Function
	
	
	Public Sub FillGrpNature(ByRef msfgtempGrd As AxwingridCAERPV1.Axwingrid, Optional ByRef OnlyGrpRow As Boolean = False) '[TB register]
		
		'Purpose      : Fill nature of TB index row into grid for all TB index rows based respective to account code
		
		'Variable declaration start
		Dim row As Integer
        
		On Error GoTo ErrHandler
		
		' Only rows whose column 11 passes IsNormalIndex are considered.
		For row = 8 To msfgtempGrd.Rows - 1 '[TB register]
			If IsNormalIndex(msfgtempGrd.TextMatrix(row, 11)) Then '[TB register]
				' With OnlyGrpRow set, only rows marked "Y" in column 18 get a nature. Otherwise
				' every row except those marked "H" does, passing find_nature the column 20 value
				' and the row.
				If OnlyGrpRow Then '[TB Register - show only the group heading & nature of the group (Not all items)]
					If msfgtempGrd.TextMatrix(row, 18) = "Y" Then
						Call find_nature(msfgtempGrd.TextMatrix(row, 20), row, msfgtempGrd) '[TB register]
					End If
				ElseIf msfgtempGrd.TextMatrix(row, 18) <> "H" Then
					Call find_nature(msfgtempGrd.TextMatrix(row, 20), row, msfgtempGrd) '[TB register]
				End If
			End If
		Next '[TB register]
		
		Exit Sub
		
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "FillGrpNature", False, True)
	End Sub

End Class
