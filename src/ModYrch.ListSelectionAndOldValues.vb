' Copies selected list items and prior-year values into the item grid, checks saved record values,
' and locates form boundary rows. listselected_yrch looks up the chosen item in the listitems
' table and writes its settings into the last row of that item's category block. It works through
' the module-level rowsel and colsel, the shared connection con, and frmmain's input box and list.
' CopyOldValuesToNewGridYRCH moves values column by column from an old grid row into a new one,
' adding rows or summing amounts as asked.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module ModYrch
	
	''' <summary>
	''' Separator removed from the "values" field, together with sColSep, before deciding whether a
	''' row holds any real value.
	''' </summary>
	Private Const sValSep As String = "%#$#%"
	

	''' <summary>
	''' Returns True as soon as any row's "values" still has text once both separators are stripped
	''' and it is trimmed, and then changes nothing. Otherwise it sets Updated to "True" on every
	''' row and returns False.
	''' </summary>
	Private Function creat_sw_ok_yrch(ByRef rs As ADODB.Recordset) As Boolean
		On Error GoTo err_
        ' An empty recordset exits at once with the default False and no rows are marked.
        If Not rs.EOF And Not rs.BOF Then rs.MoveFirst() Else Exit Function

        Do While Not rs.EOF
            ' check if a value is present
            If IsDBNull(rs.Fields("values").Value) OrElse Trim(Replace(Replace(rs.Fields("values").Value, sValSep, ""), sColSep, "")) = "" Then
            Else
                Return True
            End If
            rs.MoveNext()
        Loop
        ' Every row was empty, so the cursor is rewound to mark each one.
        rs.MoveFirst()

        Do While Not rs.EOF
            rs.Fields("Updated").Value = "True"
            rs.Update()
            rs.MoveNext()
        Loop
		Exit Function
err_: 
		Call msglog(Err.Description & Space(10) & "creat_sw_ok", False, True)
	End Function
	''' <summary>
	''' Returns the grid row that received the item, or 0 when listitems has no matching row.
	''' </summary>
	Private Function listselected_yrch(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef headstartrow As Integer, ByRef listtext As String, Optional ByRef creathead As Boolean = False, Optional ByRef headname As String = "") As Integer
		'This function is used to make selection of items from the lists
		On Error GoTo err_
		
		'variable declaration
		Dim catname As String
		Dim selcol As Integer
		Dim selrow As Integer
		Dim rssel As New ADODB.Recordset
		
		If creathead = True Then headname = createhead(headname)
		' Quotes are doubled so item text such as O'Brien stays inside the SQL literal. The status
		' column must contain the current status character, or the list status character when that
		' is set.
		If CurStatus_List_Char <> "" Then
			rssel.Open("select * from listitems where fieldname='" & Replace(listtext, "'", "''") & "' and (instr(1,status,'" & Replace(CurStatus_List_Char, "'", "''") & "')>0 or instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0)", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
		Else
			rssel.Open("select * from listitems where fieldname='" & Replace(listtext, "'", "''") & "' and instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
		End If
		
		If Not rssel.EOF And Not rssel.BOF Then
			rssel.MoveFirst()
			catname = rssel.Fields("category").Value
			' rowsel and colsel are module-level, so the category search starts from wherever an
			' earlier call left rowsel.
			colsel = 1
			rowsel = searchforcategory(msfg1, catname, rowsel, headstartrow, "")
			' Steps down while the next row's column 14 still holds the same category, so rowsel
			' ends on that block's last row. If the loop never exits early, it finishes with
			' rowsel at Rows - 1.
			For rowsel = rowsel To (msfg1.Rows - 2)
				If Trim(msfg1.TextMatrix(rowsel + 1, 14)) <> catname Then
					Exit For
				End If
			Next 
			listselected_yrch = rowsel
			msfg1.TextMatrix(rowsel, colsel) = listtext & "  "
			msfg1.TextMatrix(rowsel, 17) = Trim(rssel.Fields("subwindow").Value.ToString)
			If IsDBNull(rssel.Fields("inputvalidation").Value) = False Then
				' Listitems validation is put in front of the cell's existing rules with ",/"
				' between them, unless it is blank or "-".
				If Trim(rssel.Fields("inputvalidation").Value) <> "" And Trim(rssel.Fields("inputvalidation").Value) <> "-" Then msfg1.TextMatrix(rowsel, 15) = Trim(rssel.Fields("inputvalidation").Value.ToString) & ",/" & msfg1.TextMatrix(rowsel, 15)
			End If
			' Strips every "D" and every "USER " from the old column 19 text, then puts the
			' listitems condition in front of it.
			msfg1.TextMatrix(rowsel, 19) = Trim(rssel.Fields("condition").Value.ToString) & " " & Replace(Replace(msfg1.TextMatrix(rowsel, 19), "D", ""), "USER ", "")
			msfg1.TextMatrix(rowsel, 29) = Trim(rssel.Fields("subinmain").Value)
			If IsDBNull(rssel.Fields("condition").Value) = False Then
				' Conditions that do not mention USER get DefaultListCheck.
				If InStr(1, rssel.Fields("condition").Value, "USER") = 0 Then
					DefaultListCheck(msfg1, rowsel, colsel, 1)
				End If
			End If
			If IsDBNull(rssel.Fields("subwindow").Value) = False Then
				If UCase(Trim(rssel.Fields("subwindow").Value)) = "80CCGEQUITY" Then
					msfg1.TextMatrix(rowsel, 34) = CStr(1) & "\" & "YES"
				ElseIf UCase(Trim(rssel.Fields("subwindow").Value)) = "80GGRENT PAID" Then 
					msfg1.TextMatrix(rowsel, 34) = CStr(2) & "\" & "YES"
				ElseIf UCase(Trim(rssel.Fields("subwindow").Value)) = "80GDONATIONS" Then 
					msfg1.TextMatrix(rowsel, 34) = CStr(3) & "\" & "YES"
				ElseIf UCase(Trim(rssel.Fields("subwindow").Value)) = "ALLOWANCES" Then 
					msfg1.TextMatrix(rowsel, 34) = CStr(1) & "\" & "YES"
				End If
			End If
			If IsDBNull(rssel.Fields("aliasname").Value) = False Then
				If Trim(rssel.Fields("aliasname").Value) <> "-" And Trim(rssel.Fields("aliasname").Value) <> "" Then
					listtext = Trim(rssel.Fields("aliasname").Value)
					frmmain.txtinput.Text = listtext
					msfg1.TextMatrix(rowsel, colsel) = listtext
				End If
			End If
			' A subwindow name other than blank or "-" puts an indicator picture on the item cell.
			' Focus then moves to the input column.
			If Trim(msfg1.TextMatrix(rowsel, 17)) = "-" = False And Trim(msfg1.TextMatrix(rowsel, 17)) = "" = False Then
				msfg1.Row = rowsel
				msfg1.Col = 1
				msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
				msfg1.CellPicture = WingridCellPicture(subwindowindicationpicture, 0, 0, 0, 0)
				' That column is the number after the last comma in column 11, so "3,5,7" gives
				' column 7. With no comma, the whole text is read.
				msfg1.Col = Val(Mid(Trim(msfg1.TextMatrix(rowsel, 11)), InStrRev(Trim(msfg1.TextMatrix(rowsel, 11)), ",") + 1))
                msfg1.CellBackColor = color.White
                frmmain.txtinput.BackColor = System.Drawing.Color.White
            End If
			Call checkforaddrow(msfg1, 0)
			
			' In assessment years before 2021, a blank row is added when the filled row is second
			' to last and the last row is empty.
			If ay_First_part < 2021 Then
				If colsel = 1 And rowsel <> msfg1.Rows - 1 Then
					If rowsel = msfg1.Rows - 2 And Trim(msfg1.TextMatrix(rowsel + 1, 1)) = "" And Trim(msfg1.TextMatrix(rowsel, 1)) = "" = False Then
						Call addrow(msfg1, 0, False, False, False)
					End If
				End If
			End If
			' A "P" in column 10 runs the row's formula. Processformula_calledproc names the
			' caller only while that call runs.
			If InStr(1, UCase(msfg1.TextMatrix(rowsel, 10)), "P") > 0 Then
				'call procedure
				Processformula_calledproc = "listselected_yrch"
				Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
				Processformula_calledproc = ""
			End If
			selrow = rowsel
			selcol = colsel
			frmmain.lstsalaryitems.Visible = False
			Call checkforaddrow(msfg1, 0)
		End If
		Call close_recordsetcommon(rssel, 0, 0, True)
		Exit Function
err_: 
		Call msglog(Err.Description & Space(10) & "listselected_yrch", False, True)
		Call close_recordsetcommon(rssel, 0, 0, True)
	End Function
	''' <summary>
	''' NewColNums and OldColNums are "\"-separated lists that are read as pairs by position. Old
	''' entries are taken by the new entry's index, so too few old entries raise an error, which is
	''' logged and returns False. On success the function returns True.
	''' </summary>
	Private Function CopyOldValuesToNewGridYRCH(ByRef msfgNewGrid As AxwingridCAERPV1.Axwingrid, ByRef NewRowNum As Integer, ByVal NewColNums As String, ByRef OldRowNum As Integer, ByVal OldColNums As String, ByRef AddNewRowIfNeeded As Boolean, ByVal WindowPy As String, ByVal IndexPy As String, ByVal WindowCY As String, ByVal IndexCY As String, Optional ByVal AddToExistingList As Boolean = False, Optional ByVal arg_colstr As String = "", Optional ByRef rspass As ADODB.Recordset = Nothing) As Boolean
		On Error GoTo err_
		'variable declaration
		Dim intNewColsPy() As String
		Dim intOldColsPy() As String
		Dim intStartNewPy As Integer
		Dim intStartOldPy As Integer
		Dim blnAddedRow As Boolean
		Dim DoNotAddNewRow As Boolean
		
		intNewColsPy = Split(NewColNums, "\")
		' An empty list sets the bound to -1, so no columns are copied.
		If NewColNums = "" Then intStartNewPy = -1 Else intStartNewPy = UBound(intNewColsPy)
		intOldColsPy = Split(OldColNums, "\")
		If OldColNums = "" Then intStartOldPy = -1 Else intStartOldPy = UBound(intOldColsPy)
		
		Dim iNewYrchRow, iNewYrchCol As Integer
		
		' An "F" in header cell 19 makes column 3 the item-name column instead of column 1.
		If InStr(1, msfgNewGrid.TextMatrix(0, 19), "F") > 0 Then iNewYrchCol = 3 Else iNewYrchCol = 1
		
		If AddNewRowIfNeeded = True Then
			DoNotAddNewRow = False
			' If the item already exists and the check leaves DoNotAddNewRow False, nothing is
			' copied and the function returns False.
			If ListItemsExistCheck(WindowCY, msfgNewGrid, TelvaNix.MDIItax.MSFGYRCH, OldRowNum, NewRowNum, 0, DoNotAddNewRow, False, False, -1, -1, rspass) = True Then
				If DoNotAddNewRow = False Then Exit Function
			End If
			' for ay 2020 onwards add a row only when the first list selection is done
			If ay_First_part >= 2020 And InStr(1, msfgNewGrid.TextMatrix(iNewYrchRow, 27), "$%FirstcolNR$%", CompareMethod.Text) > 0 Then
				If DoNotAddNewRow = False Then
					Call addrow(msfgNewGrid, 0, False, False, False)
					blnAddedRow = True
				End If
			End If
			For iNewYrchRow = 0 To intStartNewPy
				If blnAddedRow = False Then If Val(intNewColsPy(iNewYrchRow)) = iNewYrchCol And DoNotAddNewRow = False Then Call addrow(msfgNewGrid, 0, False, False, False)
				' With AddToExistingList, non-name columns are added to the current amount after
				' commas are removed. For example, "1,000" plus "250" is formatted from 1250.
				If AddToExistingList = True And Val(intNewColsPy(iNewYrchRow)) <> iNewYrchCol Then
					msfgNewGrid.TextMatrix(NewRowNum, Val(intNewColsPy(iNewYrchRow))) = currformat(Val(Replace(msfgNewGrid.TextMatrix(NewRowNum, Val(intNewColsPy(iNewYrchRow))), ",", "")) + Val(Replace(clintreturn(CShort(intOldColsPy(iNewYrchRow)), OldRowNum, Nothing, arg_colstr), ",", "")), True, "", False, False)
				Else
					' When the item already exists, its name cell is left as it is and only the
					' other columns are overwritten.
					If Not (DoNotAddNewRow = True And Val(intNewColsPy(iNewYrchRow)) = iNewYrchCol) Then msfgNewGrid.TextMatrix(NewRowNum, Val(intNewColsPy(iNewYrchRow))) = clintreturn(CShort(intOldColsPy(iNewYrchRow)), OldRowNum, Nothing, arg_colstr)
				End If
				' Values that ChkPrevYearInput says came from prior-year input are made final. The
				' row's formula validation then runs again after each column.
				If ChkPrevYearInput(TelvaNix.MDIItax.MSFGYRCH, intOldColsPy(iNewYrchRow), OldRowNum, WindowPy, IndexPy, WindowCY, IndexCY, Val(intNewColsPy(iNewYrchRow))) = True Then ImportedCellMakeInputFinal(msfgNewGrid, Val(intNewColsPy(iNewYrchRow)), NewRowNum, False, "")
				Inpvaldn_basedonFormula(msfgNewGrid, NewRowNum, True, True, True, -1, "")
			Next 
		Else
			For iNewYrchRow = 0 To intStartNewPy
				If AddToExistingList = True And Val(intNewColsPy(iNewYrchRow)) <> iNewYrchCol Then
					msfgNewGrid.TextMatrix(NewRowNum, Val(intNewColsPy(iNewYrchRow))) = currformat(Val(Replace(msfgNewGrid.TextMatrix(NewRowNum, Val(intNewColsPy(iNewYrchRow))), ",", "")) + Val(Replace(clintreturn(CShort(intOldColsPy(iNewYrchRow)), OldRowNum, Nothing, arg_colstr), ",", "")), True, "", False, False)
				Else
					msfgNewGrid.TextMatrix(NewRowNum, Val(intNewColsPy(iNewYrchRow))) = clintreturn(CShort(intOldColsPy(iNewYrchRow)), OldRowNum, Nothing, arg_colstr)
				End If
				If ChkPrevYearInput(TelvaNix.MDIItax.MSFGYRCH, intOldColsPy(iNewYrchRow), OldRowNum, WindowPy, IndexPy, WindowCY, IndexCY, Val(intNewColsPy(iNewYrchRow))) = True Then ImportedCellMakeInputFinal(msfgNewGrid, Val(intNewColsPy(iNewYrchRow)), NewRowNum, False, "")
				Inpvaldn_basedonFormula(msfgNewGrid, NewRowNum, True, True, True, -1, "")
			Next 
		End If
		Return True
err_: 
		Call msglog(Err.Description & Space(10) & "CopyOldValuesToNewGridYRCH", False, True)
		
	End Function
	
	''' <summary>
	''' iStartRow is the row after the marker "START name" and iEndrow is the row before "END name".
	''' Both are matched in column 0, trimmed and case-insensitive. If no START marker is found,
	''' iStartRow stays 0.
	''' </summary>
	Private Sub form1_start_and_end_row_get(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef StrFormname As String, ByRef iStartRow As Integer, ByRef iEndrow As Integer)
		'this procedure is used to search the start of for and end of form names and returns the index of start and end
		On Error GoTo err_
		Dim i As Integer
		Dim strstart As String
		Dim strend As String
		
		strstart = "START " & UCase(StrFormname)
		strend = "END " & UCase(StrFormname)
		iStartRow = 0
		iEndrow = 0
		' The scan runs bottom-up and stops at the lowest START. Each END passed on the way
		' overwrites iEndrow, so it ends up at the END nearest below that START. With START at row
		' 4 and END at row 9, the result is 5 and 8.
		For i = msfg1.Rows - 1 To 0 Step -1
			If UCase(Trim(msfg1.TextMatrix(i, 0))) = strstart Then
				iStartRow = i + 1
				Exit For
			ElseIf UCase(Trim(msfg1.TextMatrix(i, 0))) = strend Then 
				iEndrow = i - 1
			End If
		Next 
		
		Exit Sub
		
err_: 
		Call msglog(Err.Description & Space(10) & "form1_start_and_end_row_get", False, True)
		
		
	End Sub
End Module
