' Tests one row of a source grid against the filter rules in a condition grid, then keeps that row
' or sets it aside. Each comparison row is first evaluated to TrueVal or FalseVal in column 6.
' Those flags are joined with each row's column 0 text into one expression string. The string's
' parentheses are balanced and it is passed to EvalauteCondn. A true result returns 1; otherwise
' the source row is hidden or given to MoveCondnNotMatchingRowsToTempGrd and 0 is returned.
Option Strict Off
Option Explicit On
Partial Module ModFilter

	'-------------------Start-----------------------------------
	'Purpose       : To Check The Condition
	'Inputs        :
	'Outputs       : Return TRUE Or FALSE Value
	'Dependencies  : EvalauteCondn(), MoveCondnNotMatchingRowsToTempGrd()
	'------------------End------------------------------------

	Public Function ChkCondition(ByRef MsfgSource As AxwingridCAERPV1.Axwingrid, ByRef msfgcondn As AxwingridCAERPV1.Axwingrid, ByRef SourceRow As Integer, Optional ByRef StartRow As Integer = 0, Optional ByRef EndRow As Integer = 0, Optional ByRef HideSrcRows As Byte = 0, Optional ByRef msfgtemp As AxwingridCAERPV1.Axwingrid = Nothing) As Byte
		' Any runtime error, such as CDate failing on a date it cannot parse, jumps to the
		' handler, which logs it; the function then returns 0 without hiding or moving the row.
		On Error GoTo ErrHandler
		Dim chkequal As String
		Dim findequal As String
		Dim ocperator As String
		Dim k As Integer
		Dim strCode As String
		' itr becomes True only when at least one row holds a real comparison; it decides the
		' early return after the loop.
		Dim itr As Boolean
		strCode = ""
		Dim iCondnRowIndex As Integer
		iCondnRowIndex = 1


		Dim barackets, opens, closes As Integer
		Dim ColCount As String
		Dim SourceVal, ComprVal As String

		' Row 0 is the header. The columns read here are: 2 comparison name, 3 compare value, 4
		' source column number, 5 type code, 6 result.
		For k = iCondnRowIndex To msfgcondn.Rows - 1
			chkequal = FalseVal
			findequal = Trim(UCase(msfgcondn.get_TextMatrix(k, 2)))
			'Operator
			If findequal <> "" And findequal <> "SORT" And findequal <> "REVERSE SORT" And findequal <> "MSG" Then
				itr = True
				ColCount = msfgcondn.get_TextMatrix(k, 4)
				' Val then CInt means a blank or non-numeric column 4 reads source column 0.
				SourceVal = MsfgSource.get_TextMatrix(SourceRow, CInt(Val(ColCount)))
				ocperator = msfgcondn.get_TextMatrix(k, 5)
				ComprVal = msfgcondn.get_TextMatrix(k, 3)
				'Remove Thousand Separators
				If GST_Software = 1 Then
					If ocperator = "N" Or ocperator = "M" Or ocperator = "K" Or ocperator = "J" Or ocperator = "Z" Or ocperator = "B" Then
						SourceVal = Replace(SourceVal, ",", "")
						ComprVal = Replace(ComprVal, ",", "")
					End If
				Else
					If ocperator = "N" Or ocperator = "B" Then
						SourceVal = Replace(SourceVal, ",", "")
						ComprVal = Replace(ComprVal, ",", "")
					End If
				End If

				Select Case findequal
					Case "EQUALS"
						Select Case ocperator 'equals
							Case "A", "X", "P", "L", "T" 'altertext,picture, Logo, textref,secref
								If UCase(Trim(SourceVal)) = UCase(Trim(ComprVal)) Then
									chkequal = TrueVal
								End If
							Case "N", "M", "K", "J", "Z", "B" 'Amounts, Currency, Number
								If Val(SourceVal) = Val(ComprVal) Then
									chkequal = TrueVal
								End If
							Case "D" 'Date
								' Two blank dates count as equal; if either side is blank after
								' datevalidity, the result stays FalseVal.
								If (Trim(SourceVal) = "") And (Trim(ComprVal) = "") Then
									chkequal = TrueVal
								Else
									SourceVal = datevalidity(Trim(SourceVal))
									ComprVal = datevalidity(Trim(ComprVal))

									If (Trim(SourceVal) <> "") And (Trim(ComprVal) <> "") Then
										If CDate(SourceVal) = CDate(ComprVal) Then
											chkequal = TrueVal
										End If
									End If
								End If
						End Select
					Case "DOES NOT EQUAL"
						Select Case ocperator
							Case "A", "X", "P", "L", "T"
								If UCase(Trim(SourceVal)) <> UCase(Trim(ComprVal)) Then
									chkequal = TrueVal
								End If
							Case "N", "M", "K", "J", "Z", "B" 'Amounts, Currency, Number
								If Not (Val(SourceVal) = Val(ComprVal)) Then
									chkequal = TrueVal
								End If
							Case "D" 'Date
								' Two blank dates are not unequal, but a date compared with a
								' blank counts as unequal.
								If (Trim(SourceVal) = "") And (Trim(ComprVal) = "") Then
									chkequal = FalseVal
								Else
									SourceVal = datevalidity(Trim(SourceVal))
									ComprVal = datevalidity(Trim(ComprVal))
									If (Trim(SourceVal) <> "") And (Trim(ComprVal) <> "") Then
										If Not (CDate(SourceVal) = CDate(ComprVal)) Then chkequal = TrueVal
									Else
										chkequal = TrueVal
									End If
								End If
						End Select
					' InStr with CompareMethod.Text ignores case but not padding; an empty compare
					' value makes InStr return 1, so CONTAINS is true and DOES NOT CONTAIN false.
					Case "CONTAINS"
						If InStr(1, SourceVal, ComprVal, CompareMethod.Text) > 0 Then
							chkequal = TrueVal
						End If
					Case "DOES NOT CONTAIN"
						If InStr(1, SourceVal, ComprVal, CompareMethod.Text) = 0 Then
							chkequal = TrueVal
						End If
					Case "BEGINS WITH"
						' A match must start at position 1 of the trimmed source; an empty compare
						' value also yields 1, so it passes.
						If InStr(1, Trim(SourceVal), Trim(ComprVal), CompareMethod.Text) = 1 Then
							chkequal = TrueVal
						End If
					Case "DOES NOT BEGIN WITH"
						' Compares only the first Len(compare) characters; an empty compare value
						' gives "" = "", so this test is false.
						If Not (Mid(UCase(Trim(SourceVal)), 1, Len(Trim(ComprVal))) = UCase(Trim(ComprVal))) Then
							chkequal = TrueVal
						End If
					Case "LESS THAN OR EQUAL TO"
						Select Case ocperator
							Case "A", "X", "P", "L", "T"
								' Text codes order character by character, so "10" <= "9" is true
								' here, whereas the numeric codes use Val.
								If Not (UCase(Trim(SourceVal)) > UCase(Trim(ComprVal))) Then
									chkequal = TrueVal
								End If
							Case "N", "M", "K", "J", "Z", "B" 'Amounts, Currency, Number
								If Val(SourceVal) <= Val(ComprVal) Then
									chkequal = TrueVal
								End If
							Case "D" 'Date
								' For all four ordering tests, a blank date on either side after
								' datevalidity leaves FalseVal.
								SourceVal = datevalidity(Trim(SourceVal))
								ComprVal = datevalidity(Trim(ComprVal))
								If (Trim(SourceVal) <> "") And (Trim(ComprVal) <> "") Then
									If Not (CDate(SourceVal) > CDate(ComprVal)) Then
										chkequal = TrueVal
									End If
								End If
						End Select
					Case "GREATER THAN OR EQUAL TO"
						Select Case ocperator
							Case "A", "X", "P", "L", "T"
								If Not (UCase(Trim(SourceVal)) < UCase(Trim(ComprVal))) Then
									chkequal = TrueVal
								End If
							Case "N", "M", "K", "J", "Z", "B" 'Amounts, Currency, Number
								If Val(SourceVal) >= Val(ComprVal) Then
									chkequal = TrueVal
								End If
							Case "D" 'Date
								SourceVal = datevalidity(Trim(SourceVal))
								ComprVal = datevalidity(Trim(ComprVal))
								If (Trim(SourceVal) <> "") And (Trim(ComprVal) <> "") Then
									If Not (CDate(SourceVal) < CDate(ComprVal)) Then
										chkequal = TrueVal
									End If
								End If
						End Select
					Case "LESS THAN"
						Select Case ocperator
							Case "A", "X", "P", "L", "T"
								If UCase(Trim(SourceVal)) < UCase(Trim(ComprVal)) Then
									chkequal = TrueVal
								End If
							Case "N", "M", "K", "J", "Z", "B" 'Amounts, Currency, Number
								If Val(SourceVal) < Val(ComprVal) Then
									chkequal = TrueVal
								End If
							Case "D" 'Date
								SourceVal = datevalidity(Trim(SourceVal))
								ComprVal = datevalidity(Trim(ComprVal))
								If (Trim(SourceVal) <> "") And (Trim(ComprVal) <> "") Then
									If (CDate(SourceVal) < CDate(ComprVal)) Then
										chkequal = TrueVal
									End If
								End If
						End Select
					Case "GREATER THAN"
						Select Case ocperator
							Case "A", "X", "P", "L", "T"
								If UCase(Trim(SourceVal)) > UCase(Trim(ComprVal)) Then
									chkequal = TrueVal
								End If
							Case "N", "M", "K", "J", "Z", "B" 'Amounts, Currency, Number
								If Val(SourceVal) > Val(ComprVal) Then
									chkequal = TrueVal
								End If
							Case "D" 'Date
								SourceVal = datevalidity(Trim(SourceVal))
								ComprVal = datevalidity(Trim(ComprVal))
								If (Trim(SourceVal) <> "") And (Trim(ComprVal) <> "") Then
									If (CDate(SourceVal) > CDate(ComprVal)) Then
										chkequal = TrueVal
									End If
								End If
						End Select
					Case "ENDS WITH"
						' Source "INVOICE" and compare "ICE" give start 7 - (3 - 1) = 5, and Mid
						' from 5 is "ICE", a match.
						If Not (Len(Trim(SourceVal)) < Len(Trim(ComprVal))) Then
							If (Mid(UCase(Trim(SourceVal)), (Len(UCase(Trim(SourceVal))) - (Len(Trim(ComprVal)) - 1))) = UCase(Trim(ComprVal))) Then
								chkequal = TrueVal
							End If
						End If
				End Select
				' The flag is stored per row so the next loop can splice it into the expression.
				msfgcondn.set_TextMatrix(k, 6, chkequal)
			End If
		Next k
		' With no comparison rows the source row is kept untouched and 1 is returned.
		If itr = False Then
			ChkCondition = 1
			Exit Function
		End If
		' This writes to the condition grid itself, so the bracket persists for later calls.
		If msfgcondn.get_TextMatrix(1, 0) = "" Then
			msfgcondn.set_TextMatrix(1, 0, "(")
		End If
		For k = 1 To msfgcondn.Rows - 1
			strCode = strCode & msfgcondn.get_TextMatrix(k, 0) & msfgcondn.get_TextMatrix(k, 6)
		Next
		' Column 6 is blanked so the next source row starts with no stale results.
		For k = 1 To msfgcondn.Rows - 1
			msfgcondn.set_TextMatrix(k, 6, "")
		Next 'Blank Result Column
		' Counts by length difference. If row 1 holds "(" and row 2 "((", and the flags hold no
		' brackets, opens is 3 and closes 0, so three ")" are appended.
		opens = Len(strCode) - Len(Replace(strCode, "(", ""))
		closes = Len(strCode) - Len(Replace(strCode, ")", ""))
		barackets = opens - closes
		' The function returns the default 0, and the row is neither hidden nor moved.
		If barackets < 0 Then
			Exit Function 'Return FALSE As Closing Barackets Are More Then Opening
		End If
		Do While barackets > 0
			strCode = strCode & ")"
			barackets = barackets - 1
		Loop
		' The outer pair makes the whole string a single group for EvalauteCondn.
		strCode = "(" & strCode & ")"
		Select Case EvalauteCondn(strCode)
			Case TrueVal
				'Condition Is TRUE
				ChkCondition = 1
			Case Else
				'Condition Is FALSE Hide The Row Or Move It To Temp Grid
				If HideSrcRows = 1 Then
					MsfgSource.set_RowHeight(SourceRow, 0)
				Else
					Call MoveCondnNotMatchingRowsToTempGrd(MsfgSource, msfgtemp, SourceRow, StartRow)
				End If
		End Select
		Exit Function
ErrHandler:
		' After logging, the function returns 0.
		Call msglog(Err.Description & Space(10) & "ChkCondition", False, True)
	End Function

End Module
