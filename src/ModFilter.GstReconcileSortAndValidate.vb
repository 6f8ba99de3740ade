' Supports a grid-based GST reconciliation screen in four ways: it checks that rows in a category
' range have an action entered, expands narrowed columns from a position stored in the header row,
' sorts a row range by a composite text key, and enters one validated value into a cell. The sort
' builds a fixed-width string per row from several columns into a spare column, then lets the grid
' sort that column as text. Column types and widths are kept in the module-level arrays ba and bb,
' which can carry over between calls. Fill_ITR_Value validates the value through a text box and
' recalculates formulas. For sub-window rows it then calls subwindowtomain for SWrow and
' recalculates that row.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Text

Partial Module ModFilter

	''' <summary>
	''' Type code for each sort column, and only its first letter is tested. N, M, K, J, Z, I, G and
	''' B are numeric, D is a date, and anything else is text. It is kept after a flag 1 call so a
	''' later call can reuse it.
	''' </summary>
	Private ba() As String
	''' <summary>
	''' Key width for each sort column, stored as a string and parallel to ba. It is 14 or 15 for
	''' numeric codes, otherwise a looked-up limit or 25. It is erased at the end of a sort only
	''' when flag is 0 or 2.
	''' </summary>
	Private bb() As String

	''' <summary>
	''' Scans the range bottom-up and returns False at the first unmarked row whose action cell is
	''' blank, after showing message 1594, recalculating and focusing the action column. It returns
	''' True when no such row exists or when CatEndRow is below CatStartRow.
	''' </summary>
	Private Function Reconcile_Step3Validate(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef CatStartRow As Integer, ByRef CatEndRow As Integer, ByRef Action_col As Integer) As Boolean

		On Error GoTo errHandler

		Dim i As Integer
		For i = CatEndRow To CatStartRow Step -1
			' Rows carrying the marker text in column 35 or in column 20 are exempt from the
			' check.
			If InStr(1, msfg1.TextMatrix(i, 35), "$%M$%1$%M$%", CompareMethod.Text) = 0 Then
				If InStr(1, msfg1.TextMatrix(i, 20), "±A±EMPTY±A±", CompareMethod.Text) = 0 Then
					If Trim(msfg1.TextMatrix(i, Action_col)) = "" Then
						Dim msg1 As String
						msg1 = "YES"
						Call MsgWelrezo("1594", "", "", msg1)
						filemodule.rowsel = 0
						Call processformula(msfg1, filemodule.rowsel, True, False, False, False, False, False, "", 0)
						setflags_forfile_edit(False)
						msfg1.Redraw = True

						Call MsgWelrezo("1594", "", "", "")
						' Focus goes to the first row of the range whose height is above zero, not
						' to the blank row that was found.
						For j As Integer = CatStartRow To CatEndRow
							If msfg1.RowHeight(j) > 0 Then
								msfg1.Row = j
								Exit For
							End If
						Next j
						msfg1.Col = Action_col
						i = msfg1.CellLeft
						msfg1.Focus()
						Reconcile_Step3Validate = False
						Exit Function
					End If
				End If
			End If
		Next

		Reconcile_Step3Validate = True

	Exit Function
errHandler:
		Dim vError As String
		' Errors are logged with the method name and also make the check fail.
		vError = Err.Description & Space(10) & "Reconcile_Step3Validate"
		msglog(vError, False, True)
		Reconcile_Step3Validate = False
	End Function

	''' <summary>
	''' Selects the cell after a position stored as text in header cell (0, 19), then expands shrunk
	''' columns starting from the first column to its right whose width is above 0 and below 75.
	''' </summary>
	Public Sub ExpandAllShrinkedRowsCols(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)

		On Error GoTo ErrHandler

		Dim currentrow, currentcol As Integer
		currentrow = 0
		currentcol = 0
		' Example: "\5\12" gives currentcol 5 (text between the first two backslashes) and
		' currentrow 12. Without any backslash both stay 0. With only a leading backslash the Mid
		' length goes negative, and the error lands in the handler.
		If InStr(1, msfg1.TextMatrix(0, 19), "\") > 0 Then
			If IsNumeric(Mid(msfg1.TextMatrix(0, 19), 2, InStr(2, msfg1.TextMatrix(0, 19), "\") - 2)) Then currentcol = CShort(Mid(msfg1.TextMatrix(0, 19), 2, InStr(2, msfg1.TextMatrix(0, 19), "\") - 2))
			If IsNumeric(Mid(msfg1.TextMatrix(0, 19), InStrRev(msfg1.TextMatrix(0, 19), "\") + 1)) Then
				currentrow = CShort(Mid(msfg1.TextMatrix(0, 19), InStrRev(msfg1.TextMatrix(0, 19), "\") + 1))
				' The row is decremented here and incremented when assigned to Row, so a stored
				' row n above 0 selects row n, while 0 selects row 1.
				If currentrow > 0 Then currentrow = currentrow - 1
			End If
		End If
		msfg1.Row = currentrow + 1
		msfg1.Col = currentcol + 1
		Dim j As Integer
		' If no narrow column follows, Col stays at currentcol + 1.
		For j = currentcol + 1 To msfg1.Cols - 1
			If msfg1.ColWidth(j) > 0 And msfg1.ColWidth(j) < 75 Then
				msfg1.Col = j
				Exit For
			End If
		Next

		expandshrinkedcolumns(msfg1, msfg1.Row, msfg1.Col)

		Exit Sub

ErrHandler:
		Dim vError As String
		vError = Err.Description & Space(10) & "ExpandAllShrinkedRowsCols"
		msglog(vError, False, True)

	End Sub


	''' <summary>
	''' Writes a text sort key for each row from StartRow to EndRow into SortTmpCol, then sorts the
	''' range on that column as strings, ascending unless bDesc. DirectSort skips key building and
	''' sorts what SortTmpCol already holds, and avoidsort builds keys without sorting. Flag 0 works
	''' alone, flag 1 computes ba and bb and keeps them, and flag 2 reuses bb, shifts column numbers
	''' down by one and passes the keys to PrepareColAndSortExcel.
	''' </summary>
	Public Sub GST_Reconcile_SortRows(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal StartRow As Integer, ByVal EndRow As Integer, ByVal SortCols As String, ByVal SortTmpCol As Integer, ByVal strInputCols As String, ByVal strInputvalidations As String, Optional ByVal bDesc As Boolean = False, Optional ByVal DirectSort As Boolean = False, Optional ByRef subwindowstart_row As Integer = 0, Optional ByVal avoidprocessformula As Boolean = False, Optional ByVal pb1 As System.Windows.Forms.ProgressBar = Nothing, Optional ByRef flag As Byte = 0, Optional ByVal importRange As Object = Nothing, Optional ByVal Grnlrformula_Str As String = "", Optional ByVal avoidsort As Boolean = False)

		On Error GoTo ErrHandler
		Dim aCols() As String
		' -2 means no granularity routine set the count, so loops fall back to UBound(aCols). -1
		' means an empty SortCols, so every column loop runs zero times and keys are empty.
		Dim maxcols As Integer = -2
		aCols = Nothing
		Dim bgridfocus As Boolean = Gridfocus
		Dim showprogressbar As Boolean
		If pb1 IsNot Nothing AndAlso pb1.Visible Then showprogressbar = True
		Dim Row As Integer
		Dim ColPos As Integer
		If Not DirectSort Then
			For Row = StartRow To EndRow
				' With a granularity formula, columns and types are worked out again for each row.
				' Otherwise they come from SortCols once, at StartRow, and are reused for the rest
				' of the range.
				If Trim(Grnlrformula_Str) <> "" Or (Trim(Grnlrformula_Str) = "" And Row = StartRow) Then
					If Trim(Grnlrformula_Str) <> "" Then
						set_granularity(Grnlrformula_Str, aCols, msfg1, Row, maxcols, False)
						getgrnlrcoltypes(ba, aCols, aCols, aCols, msfg1, Row, "", "", EndRow, maxcols, maxcols)
					Else
						aCols = Split(SortCols, ",")
						If SortCols = "" Then
							maxcols = -1
						Else
							maxcols = UBound(aCols)
						End If
						ReDim ba(maxcols)
					End If
					If flag = 0 Or flag = 1 Then
						ReDim bb(IIf(maxcols <> -2, maxcols, UBound(aCols)))
						Dim maxcurrentcells As Integer
						maxcurrentcells = IIf(maxcols <> -2, maxcols, UBound(aCols))
						For ColPos = 0 To maxcurrentcells
							' Only without a granularity formula is the type read from the input
							' validation lists; otherwise ba is as left by getgrnlrcoltypes.
							If Trim(Grnlrformula_Str) = "" Then ba(ColPos) = Trim(checkfordatavalidity(strInputCols, strInputvalidations, CShort(aCols(ColPos))))
							Dim currentrowsel As Integer = filemodule.rowsel
							' Width lookups below run with rowsel at EndRow, and the previous
							' value is restored after each column.
							filemodule.rowsel = EndRow
							Dim Max_Value As String = ""

							Select Case Left(ba(ColPos), 1)
								Case "N", "M", "K", "J", "Z", "I", "G"
									Max_Value = "14"
								Case "B"
									Max_Value = "15"
								Case Else
									Max_Value = ModProcessFormula.get_maxlimit(msfg1, ba(ColPos))
									If Trim(Max_Value) <> "" Then
										' Only the part before the first & is kept as the width.
										If InStr(1, Max_Value, "&") > 0 Then Max_Value = Mid(Max_Value, 1, InStr(1, Max_Value, "&") - 1)
									Else
										' For L or W columns with a P control in column 10 of
										' EndRow, the list is filled and the longest item length
										' becomes the width, with 25 as the fallback.
										If (Left(ba(ColPos), 1) = "L" OrElse Left(ba(ColPos), 1) = "W") AndAlso ThisColHasControl(msfg1.TextMatrix(EndRow, 10), "P", CShort(aCols(ColPos)), "", False) Then
											selectfromlist(msfg1, "", frmfbt.lstsalaryitems, rssublist, filemodule.rowsel, CShort(aCols(ColPos)), False, False, False, True)
											Max_Value = GetMaxLength_OFListItem(frmfbt.lstsalaryitems)
											If Trim(Max_Value) = "" Then Max_Value = "25"
										Else
											Max_Value = "25"
										End If
									End If
							End Select
							bb(ColPos) = Max_Value
							filemodule.rowsel = currentrowsel
						Next
					Else
						If flag = 2 Then
							For ColPos = 0 To IIf(maxcols <> -2, maxcols, UBound(aCols))
								' Column numbers are reduced by one in place. With a fixed
								' SortCols list this happens once, at StartRow.
								aCols(ColPos) = CStr(CDbl(aCols(ColPos)) - 1)
							Next ColPos
						End If
					End If
				End If
				Dim SortCol As String
				SortCol = ""
				For ColPos = 0 To IIf(maxcols <> -2, maxcols, UBound(aCols))
					Select Case Left(ba(ColPos), 1)
						Case "N", "M", "K", "J", "Z", "I", "G", "B"
							' Numeric keys are zero-padded to a fixed width with an explicit sign.
							' Example: width 14 and cell 12.5 give +00000000000012.5000, which is
							' 20 characters.
							SortCol = SortCol & VB6.Format(msfg1.TextMatrix(Row, CInt(aCols(ColPos))), "+" & New StringBuilder().Append("0"c, CInt(Val(bb(ColPos)))).ToString & ".0000" & ";-" & New StringBuilder().Append("0"c, CInt(Val(bb(ColPos)))).ToString & ".0000")
						' Dates become yyyyMMdd so text order is date order, and a blank cell is
						' formatted from "0".
						Case "D"
							If Trim(msfg1.TextMatrix(Row, CInt(aCols(ColPos)))) = "" Then
								SortCol = SortCol & VB6.Format("0", "yyyyMMdd")
							Else
								SortCol = SortCol & VB6.Format(msfg1.TextMatrix(Row, CInt(aCols(ColPos))), "yyyyMMdd")
							End If
						Case Else

							Dim SortStr As String
							SortStr = Trim(msfg1.TextMatrix(Row, CInt(aCols(ColPos))))
							' Numbers in text columns get leading spaces, and other text loses its
							' spaces and gets trailing ones, both to width bb + 3 (width 25 pads
							' to 28). Longer values are kept whole, shifting the pieces of later
							' columns.
							If IsNumeric(SortStr) Then
								'It handles nagative values also correct sorting solved
								SortStr = VB6.Format(SortStr, "0.0000")
								If Len(SortStr) < Val(bb(ColPos)) + 3 Then SortStr = Space(Val(bb(ColPos)) + 3 - Len(SortStr)) & SortStr
							Else
								SortStr = Replace(SortStr, " ", "")
								If Len(SortStr) < Val(bb(ColPos)) + 3 Then SortStr = SortStr & Space(Val(bb(ColPos)) + 3 - Len(SortStr))
							End If
							'Place the sort string at the end of the col
							SortCol = SortCol & SortStr
					End Select
				Next ColPos
				' The key concatenates each sort column's piece, so the first column decides the
				' order and later ones break ties.
				msfg1.TextMatrix(Row, SortTmpCol) = SortCol
				' The bar advances on each row number divisible by 1000, and only if it was
				' visible at the start.
				If showprogressbar AndAlso Row Mod 1000 = 0 Then pb1.Value += 1
			Next Row

			If flag = 2 Then PrepareColAndSortExcel(msfg1, SortTmpCol, importRange, bDesc)

		End If


		' A single-row range is not sorted. Gridfocus is raised for the sort and restored
		' afterwards.
		If (EndRow - StartRow + 1) > 1 Then
			Gridfocus = True
			msfg1.Row = StartRow
			msfg1.Col = SortTmpCol
			msfg1.RowSel = EndRow
			msfg1.ColSel = SortTmpCol
			If avoidsort = False Then
				If bDesc Then
					msfg1.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringDescending
				Else
					msfg1.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringAscending
				End If
			End If
			If Not avoidprocessformula Then
				reidentify_gstflex_1st_row(msfg1, StartRow, EndRow, subwindowstart_row)
			End If
			Gridfocus = bgridfocus
		End If

		aCols = Nothing
		' Flag 1 keeps ba and bb for a following flag 2 call.
		If flag = 0 Or flag = 2 Then
			Erase ba, bb
		End If

	Exit Sub

ErrHandler:
		' Gridfocus is restored here too, since the error may come after it was set to True.
		Gridfocus = bgridfocus
		Dim vError As String
		vError = Err.Description & Space(10) & "GST_Reconcile_SortRows"
		msglog(vError, False, True)

	End Sub

	' Enters the value in the cell for ITR. It also checks data validity and maxlength
	' It process the formula if specified for the cell.
	Public Sub Fill_ITR_Value(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal myValue As String, ByVal subwindowname As String, ByVal SWrow As Integer, ByVal txtTextbox As System.Windows.Forms.TextBox, Optional ByRef ErrOcc As Boolean = False, Optional ByVal ExcelImport As Boolean = False, Optional ByRef AvoidSubwindowtomain As Boolean = False, Optional ByRef isflexrow As Boolean = False)

10:		On Error GoTo ErrHandler
20:		Dim i As Integer
30:		Dim tempstr As String
40:		Dim datatype As String
50:		Dim mprowOrg As String
60:		Dim startrow As Integer
70:		Dim mSWrow As Integer
80:		datatype = checkfordatavalidity(msfg1.TextMatrix(filemodule.rowsel, 11), msfg1.TextMatrix(filemodule.rowsel, 15), -1)
90:		If ExcelImport Then
100:			If datatype = "W" Then Exit Sub
110:			If datatype = "L" And InStr(1, msfg1.TextMatrix(filemodule.rowsel, 10), "\P") <= 0 Then
120:				Exit Sub
			End If
			'Blank Values
140:			If Mid(Trim(datatype), 1, 1) = "N" OrElse Mid(Trim(datatype), 1, 1) = "M" OrElse Mid(Trim(datatype), 1, 1) = "J" OrElse Mid(Trim(datatype), 1, 1) = "B" Then
150:				If InStr(1, myValue, ".") > 0 And Val(myValue) <> 0 Then
160:					myValue = Val(myValue) / Math.Abs(Val(myValue)) * Int(Math.Abs(Val(myValue)) + 0.5)
170:				End If
180:			End If
190:		End If
200:		placetxtflag = True
210:		If myValue <> "" Then
220:			txtTextbox.Text = ""
230:		Else
240:			txtTextbox.Text = " "
250:		End If
260:		placetxtflag = False
270:		txtTextbox.Text = myValue
280:		If check_current_cell_validation(msfg1, txtTextbox, datatype, 0, False, False, False, False, True, False, "") <> "" Then
290:			txtTextbox.Text = ""
300:			If ExcelImport Then
310:				ErrOcc = True
320:				If subwindowname = "" Then
330:					msfg1.Row = filemodule.rowsel
340:					msfg1.Col = filemodule.colsel
350:					msfg1.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HE4E1FF)
360:				End If
370:			End If
380:		Else
390:			If Trim(txtTextbox.Text) <> "" Then
400:				tempstr = txtTextbox.Text
410:				If CheckMaxLength(datatype, tempstr, False) <> "" Then
420:					txtTextbox.Text = ""
430:					If ExcelImport Then
440:						ErrOcc = True
450:						If subwindowname = "" Then
460:							msfg1.Row = filemodule.rowsel
470:							msfg1.Col = filemodule.colsel
480:							msfg1.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HE4E1FF)
490:						End If
500:					End If
510:				Else
520:					txtTextbox.Text = tempstr
530:				End If
540:			End If
550:		End If
560:		If ExcelImport = False Then
570:			If CheckMaxLength(datatype, myValue, False) <> "" Then
580:				txtTextbox.Text = ""
590:			End If
600:		End If
610:		If isflexrow Then
620:			checkforaddrow(msfg1, 1)
630:			If Trim(msfg1.TextMatrix(filemodule.rowsel + 1, 0)) = "" Then
640:				msfg1.TextMatrix(filemodule.rowsel + 1, 0) = msfg1.TextMatrix(filemodule.rowsel, 0)
650:			End If
660:		End If
670:		processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
680:		If AvoidSubwindowtomain = False Then
690:			If subwindowname <> "" And subwindowname <> "SUB" Then
700:				mprowOrg = msfg1.TextMatrix(filemodule.rowsel, 0)
710:				For i = filemodule.rowsel To 0 Step -1
720:					If (mprowOrg <> msfg1.TextMatrix(i, 0)) Then
730:						startrow = i + 1
740:						Exit For
760:					End If
				Next i
770:				mSWrow = Val(msfg1.TextMatrix(SWrow, 11))
780:				subwindowtomain(msfg1, msfg1, SWrow, mSWrow, False, startrow)
790:				filemodule.rowsel = SWrow
800:				processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
810:			End If
820:		End If
830:	Exit Sub
' Errors are logged with the description, method name and parameters. Erl() returns the numeric
' label of the last statement reached, which is why each statement in the method carries a number.
ErrHandler:
840:		SpecialErrorMsgLog((Err.Description), "Fill_ITR_Value", "ColNumber=" & colsel & " subwindowname=" & subwindowname & " SWrow=" & SWrow & " ErrOcc=" & ErrOcc & " ExcelImport=" & ExcelImport & " AvoidSubwindowtomain=" & AvoidSubwindowtomain & " isflexrow=" & isflexrow & ",Erl=" & Erl(), msfg1, True, False, False, False, -1)
	End Sub

End Module
