' Turns the profit and loss result into a balance sheet posting, and rounds the grid's amounts to
' whole units without letting the rounding errors add up. PLBalanceTreatmentInBS finds the profit
' or loss row and hands its current and previous amounts to profit_to_BS. GetPLRow does the row
' lookup. BSPLRoundOff clears msfgroundoff and then calls CheckAndRoundOff twice, once for index
' groups 3/4 and once for 5/6. The leftover from the first call is carried into the second.
' removedecimal then rounds every eligible row, and each changed row is logged to msfgroundoff
' through filling_msfgroundoff before the totals are rebuilt.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Returns True when no matching row is found. Returns the result of the first profit_to_BS
	''' call that is reached, except in the trial balance branch, where only a False result stops
	''' the search.
	''' </summary>
	Private Function PLBalanceTreatmentInBS() As Boolean
		On Error GoTo ErrPart
		
		Dim i As Integer
		Dim oldBS_BF_str1 As String = ""
		Dim oldBS_BF_str2 As String = ""
		Dim newBS_BF_str1 As String = ""
		Dim newBS_BF_str2 As String = ""
		
		Dim txt As String = ""
		Dim row_BF As Integer
		Dim lagAppSec As Boolean
		
		' Only rows 1 and 2 are used. Each row's column 1 text is split at the first backslash
		' into a left-side label and a right-side label. A row without a backslash leaves both
		' labels blank.
		For i = 1 To MsfgBsProfit.Rows - 1
			txt = Trim(MsfgBsProfit.TextMatrix(i, 1))
			If InStr(1, txt, "\") > 0 Then
				If i = 1 Then
					oldBS_BF_str1 = Mid(txt, 1, InStr(1, txt, "\") - 1)
					oldBS_BF_str2 = Mid(txt, InStr(1, txt, "\") + 1)
				ElseIf i = 2 Then 
					newBS_BF_str1 = Mid(txt, 1, InStr(1, txt, "\") - 1)
					newBS_BF_str2 = Mid(txt, InStr(1, txt, "\") + 1)
				End If
			End If
		Next 
		
		If IsTBvertical Then
			'------Balance carried to Balance Sheet
			row_BF = GetPLRow(MsfgPL, PLDespCol1, PLMainamtCol1, "Balance carried to Balance Sheet")
			If row_BF = -1 Then
				row_BF = GetPLRow(MsfgPL, PLDespCol1, PLMainamtCol1, "Net Profit for the period")
			End If
			If row_BF = -1 Then
				row_BF = GetPLRow(MsfgPL, PLDespCol1, PLMainamtCol1, "Net Profit/(Loss) for the period")
			End If
			
			If row_BF = -1 Then
				row_BF = GetPLRow(MsfgPL, PLDespCol1, PLMainamtCol1, "Profit for the period")
			End If
			If row_BF = -1 Then
				row_BF = GetPLRow(MsfgPL, PLDespCol1, PLMainamtCol1, "Profit/(Loss) for the period")
			End If
			If row_BF <> -1 Then
				Return profit_to_BS(GetNegetiveAmt(Trim(MsfgPL.TextMatrix(row_BF, PLMainamtCol1)), True), False, "APPR", "", GetNegetiveAmt(MsfgPL.TextMatrix(row_BF, PLPrevAmtCol1), True))
			End If
		Else
			' Scans from the bottom up for the appropriation section in either argument column. It
			' stops at the first row found.
			For i = MsfgPL.Rows - 1 To 1 Step -1
				If getArgColVal("PLAPPSEC", MsfgPL.TextMatrix(i, PLArgCol1)) = "P & L APPROPRIATION" Or getArgColVal("PLAPPSEC", MsfgPL.TextMatrix(i, PLArgCol2)) = "P & L APPROPRIATION" Then
					lagAppSec = True
					Exit For
				End If
			Next 
			If lagAppSec Then
				row_BF = GetPLRow(MsfgPL, PLDespCol1, PLMainamtCol1, oldBS_BF_str1)
				If row_BF <> -1 Then
					Return profit_to_BS(Replace(Trim(MsfgPL.TextMatrix(row_BF, PLMainamtCol1)), ",", ""), False, "APPR", "", GetNegetiveAmt(MsfgPL.TextMatrix(row_BF, PLPrevAmtCol1), True))
				End If
				
				' On the right-hand side the current and previous amounts are negated, so a
				' right-side balance of 1,200 is passed as -1200.
				row_BF = GetPLRow(MsfgPL, PLDespCol2, PLMainamtCol2, oldBS_BF_str2)
				If row_BF <> -1 Then
					Return profit_to_BS(Val(Replace(Trim(MsfgPL.TextMatrix(row_BF, PLMainamtCol2)), ",", "")) * -1, False, "APPR", "", Val(GetNegetiveAmt(MsfgPL.TextMatrix(row_BF, PLPrevAmtCol2), True)) * -1)
				End If
			Else
				Dim dblProfitfield As String = ""
				Dim row_PL As Integer
				' Finds the "Profit & Loss A/c" row in the adjusted trial balance. Column 19 is
				' matched, with 8 and the last row passed as the search bounds.
				row_PL = SearchGrid_GetRowNum(MSFgTrialBalAdj, 19, "Profit & Loss A/c", 8, MSFgTrialBalAdj.Rows - 1)
				If row_PL <> -1 Then
					If Trim(MSFgTrialBalAdj.TextMatrix(row_PL, 2)) <> "" Then
						' The previous-year figure comes from column 2 as it is. If column 2 is
						' blank, column 1 is used and its sign is flipped.
						dblProfitfield = GetNegetiveAmt(MSFgTrialBalAdj.TextMatrix(row_PL, 2), True)
					Else
						If Trim(MSFgTrialBalAdj.TextMatrix(row_PL, 1)) <> "" Then
							dblProfitfield = Val(GetNegetiveAmt(MSFgTrialBalAdj.TextMatrix(row_PL, 1), True)) * -1
						End If
					End If
					
					' Column 9 is checked before column 8. A column 9 amount is sent as "LOSS"
					' with its sign kept, and a column 8 amount is sent as "PROFIT" after
					' negation. When both are blank, only the previous-year figure is posted.
					If Trim(MSFgTrialBalAdj.TextMatrix(row_PL, 9)) <> "" Then
						PLBalanceTreatmentInBS = profit_to_BS(Val(Replace(Trim(MSFgTrialBalAdj.TextMatrix(row_PL, 9)), ",", "")), True, "LOSS", MSFgTrialBalAdj.TextMatrix(row_PL, 4), dblProfitfield)
						If Not PLBalanceTreatmentInBS Then
							Return PLBalanceTreatmentInBS
						End If
					ElseIf Trim(MSFgTrialBalAdj.TextMatrix(row_PL, 8)) <> "" Then 
						PLBalanceTreatmentInBS = profit_to_BS(Val(Replace(Trim(MSFgTrialBalAdj.TextMatrix(row_PL, 8)), ",", "")) * -1, True, "PROFIT", MSFgTrialBalAdj.TextMatrix(row_PL, 4), dblProfitfield)
						If Not PLBalanceTreatmentInBS Then
							Return PLBalanceTreatmentInBS
						End If
					Else
						If Trim(dblProfitfield) <> "" Then
							PLBalanceTreatmentInBS = profit_to_BS("", False, "", MSFgTrialBalAdj.TextMatrix(row_PL, 4), dblProfitfield)
							If Not PLBalanceTreatmentInBS Then
								Return PLBalanceTreatmentInBS
							End If
						End If
					End If
				End If
				
				' Runs even after a successful trial balance posting. It looks up the labels taken
				' from row 2 of MsfgBsProfit.
				row_BF = GetPLRow(MsfgPL, PLDespCol1, PLMainamtCol1, newBS_BF_str1)
				If row_BF <> -1 Then
					Return profit_to_BS(Replace(Trim(MsfgPL.TextMatrix(row_BF, PLMainamtCol1)), ",", ""), False, "PROFIT", "", GetNegetiveAmt(MsfgPL.TextMatrix(row_BF, PLPrevAmtCol1), True))
				End If
				
				row_BF = GetPLRow(MsfgPL, PLDespCol2, PLMainamtCol2, newBS_BF_str2)
				If row_BF <> -1 Then
					Return profit_to_BS(Val(Replace(Trim(MsfgPL.TextMatrix(row_BF, PLMainamtCol2)), ",", "")) * -1, False, "LOSS", "", Val(GetNegetiveAmt(MsfgPL.TextMatrix(row_BF, PLPrevAmtCol2), True)) * -1)
				End If
			End If
		End If
		
		' On error the message is logged, and the function returns whatever value it already
		' holds. That value is False unless an earlier profit_to_BS assignment set it.
		Return True
		
ErrPart: 
		msglog(Err.Description & Space(10) & "PLBalanceTreatmentInBS", False, True)
		
	End Function
	
	''' <summary>
	''' Walks up from the last row and compares the trimmed description with search_str, ignoring
	''' case. Row 0 is never examined.
	''' </summary>
	Private Function GetPLRow(ByVal MsfgPL As AxwingridCAERPV1.Axwingrid, ByVal DespCol As Integer, ByVal mainAmtcol As Integer, ByVal search_str As String) As Integer
		On Error GoTo ErrPart
		Dim i As Integer
		GetPLRow = -1
		For i = MsfgPL.Rows - 1 To 1 Step -1
			' A zero-height row ends the search with -1, so matches above the first hidden row
			' from the bottom are never reached.
			If MsfgPL.RowHeight(i) = 0 Then
				Exit Function
			End If
			If UCase(Trim(MsfgPL.TextMatrix(i, DespCol))) = UCase(search_str) Then
				GetPLRow = i
				Exit Function
			End If
		Next 
		Exit Function
ErrPart: 
		msglog(Err.Description & Space(10) & "GetPLRow", False, True)
	End Function
	
	Private Sub BSPLRoundOff(ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef PrevYearFlag As Boolean = False)
		On Error GoTo ErrPart
		msfgroundoff.Rows = 0
		Dim AddCr_AO As Double
		' The first call returns the fraction it could not settle. The second call adds that
		' fraction to its own rounding gap, so the two groups are balanced together.
		AddCr_AO = CheckAndRoundOff(",3,4,", msfg, PrevYearFlag)
		CheckAndRoundOff(",5,6,", msfg, PrevYearFlag, AddCr_AO)
		removedecimal(msfg, PrevYearFlag)
		trial_msfgroundoff(msfg, True, PrevYearFlag)
		If Not PrevYearFlag Then
			trailbal_total(msfg, True)
		Else
			OldTotalYRCH(msfg)
		End If
		Exit Sub
ErrPart: 
		msglog(Err.Description & Space(10) & "BSPLRoundOff", False, True)
	End Sub
	
	''' <summary>
	''' The columns depend on PrevYearFlag: 9 and 8 for the current year, 2 and 1 for the previous
	''' year. Returns the leftover fraction only when roundAdd is 0, and 0 otherwise.
	''' </summary>
	Private Function CheckAndRoundOff(ByRef indexs As String, ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef PrevYearFlag As Boolean = False, Optional ByRef roundAdd As Double = 0) As Double
		On Error GoTo ErrPart
		Dim i As Integer
		Dim col_Cr As Byte
		Dim col_Ao As Byte
		If PrevYearFlag Then
			col_Cr = 2
			col_Ao = 1
		Else
			col_Cr = 9
			col_Ao = 8
		End If
		
		Dim dblAddCr_AO As Double
		Dim dblAddCr_AO_WithRound As Double
		Dim addCr As Boolean
		Dim sumCr As Double
		Dim sumAo As Double
		Dim sumCrAo As Double
		
		For i = 0 To msfg.Rows - 1
			If IsNormalIndex(msfg.TextMatrix(i, 11)) Then
				' A row counts only when column 18 is "N" and the first character of column 11
				' appears between commas in indexs.
				If InStr(indexs, "," & Mid(msfg.TextMatrix(i, 11), 1, 1) & ",") > 0 And UCase(msfg.TextMatrix(i, 18)) = "N" Then
					sumCr += Val(Replace(msfg.TextMatrix(i, col_Cr), ",", ""))
					sumAo += Val(Replace(msfg.TextMatrix(i, col_Ao), ",", ""))
					' Adds half-up rounded values, for example 10.60 becomes 11 and 5.40 becomes
					' 5. These sums are set against the raw sums to measure the rounding gap of
					' each column.
					dblAddCr_AO += Int(val_clear_coma(msfg.TextMatrix(i, col_Cr)) + 0.5)
					sumCrAo += Int(val_clear_coma(msfg.TextMatrix(i, col_Ao)) + 0.5)
				End If
			End If
		Next 
		
		sumCr = twoDigit_decimalNumber(sumCr)
		sumAo = twoDigit_decimalNumber(sumAo)
		Dim aoDouble As Double = subtract_twoDigitDecimal_double(sumAo, sumCrAo)
		Dim crDouble As Double = subtract_twoDigitDecimal_double(sumCr, dblAddCr_AO)
		
		If roundAdd = 0 Then
			' The gap is turned into whole-unit adjustments. For example, if aoDouble - crDouble
			' is -1.10, its magnitude rounds to 1 and takes the sign to give -1. Negation then
			' gives 1, which means one adjustRoundoff call with addCr True, and the function
			' returns the gap plus 1, or -0.10. A gap of 0.5 or less makes no adjustment.
			If Math.Abs(aoDouble - crDouble) > 0.5 Then
				dblAddCr_AO_WithRound = twoDigit_decimalNumber(Math.Abs(aoDouble - crDouble))
				dblAddCr_AO_WithRound = Int(val_clear_coma(dblAddCr_AO_WithRound) + 0.5)
				If (aoDouble - crDouble) < 0 Then
					dblAddCr_AO_WithRound = dblAddCr_AO_WithRound * -1
				End If
				dblAddCr_AO_WithRound = dblAddCr_AO_WithRound * -1
				CheckAndRoundOff = subtract_twoDigitDecimal_double(aoDouble, crDouble) + dblAddCr_AO_WithRound
			Else
				CheckAndRoundOff = subtract_twoDigitDecimal_double(aoDouble, crDouble)
			End If
		Else
			dblAddCr_AO_WithRound = subtract_twoDigitDecimal_double(aoDouble, crDouble) + twoDigit_decimalNumber(roundAdd)
			dblAddCr_AO_WithRound = dblAddCr_AO_WithRound * -1
		End If
		If dblAddCr_AO_WithRound > 0 Then
			addCr = True
		End If
		Dim r As Integer
		' CInt rounds to even, so a magnitude of 0.5 makes no call, while 1.5 makes two calls.
		For r = 1 To CInt(Math.Abs(dblAddCr_AO_WithRound))
			adjustRoundoff(addCr, indexs, msfg, PrevYearFlag)
		Next 
		Exit Function
ErrPart: 
		msglog(Err.Description & Space(10) & "CheckAndRoundOff", False, True)
	End Function
	
	
	
	''' <summary>
	''' Makes one whole-unit correction. It either rounds up the cell whose fraction is nearest
	''' below 0.5 in the column being raised, or rounds down the cell whose fraction is nearest at
	''' or above 0.5 in the other column, whichever moves the figures less.
	''' </summary>
	Private Sub adjustRoundoff(ByVal addCr As Boolean, ByRef indexs As String, ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef PrevYearFlag As Boolean = False)
		On Error GoTo ErrPart
		Dim colCrAo As Integer
		Dim colLessCrAo As Integer
		Dim tempCriteria As Double
		Dim tempCriteria2 As Double
		Dim row_addAo As Integer
		Dim col_Cr As Byte
		Dim col_Ao As Byte
		If PrevYearFlag Then
			col_Cr = 2
			col_Ao = 1
		Else
			col_Cr = 9
			col_Ao = 8
		End If
		
		Dim closestAddCr As Double
		Dim row_LessAo As Integer
		Dim closestLessCr As Double
		
		If addCr Then
			colCrAo = col_Cr
			colLessCrAo = col_Ao
		Else
			colCrAo = col_Ao
			colLessCrAo = col_Cr
		End If
		
		closestAddCr = 1
		closestLessCr = 0
		Dim dbl5050 As Double = 0.5
		For i2 As Integer = 0 To msfg.Rows - 1
			If IsNormalIndex(msfg.TextMatrix(i2, 11)) And UCase(msfg.TextMatrix(i2, 18)) = "N" Then
				If InStr(indexs, "," & Mid(msfg.TextMatrix(i2, 11), 1, 1) & ",") > 0 Then
					If InStr(msfg.TextMatrix(i2, colCrAo), ".") > 0 Then
						' The fraction is read from the text starting at the decimal point, so
						' "1,234.45" gives 0.45.
						tempCriteria = Val(Mid(msfg.TextMatrix(i2, colCrAo), InStr(msfg.TextMatrix(i2, colCrAo), ".")))
						If tempCriteria < dbl5050 And tempCriteria > closestLessCr Then
							closestLessCr = tempCriteria
							row_LessAo = i2
						End If
					End If
					If InStr(msfg.TextMatrix(i2, colLessCrAo), ".") > 0 Then
						tempCriteria2 = Val(Mid(msfg.TextMatrix(i2, colLessCrAo), InStr(msfg.TextMatrix(i2, colLessCrAo), ".")))
						If tempCriteria2 >= dbl5050 And tempCriteria2 < closestAddCr Then
							closestAddCr = tempCriteria2
							row_addAo = i2
						End If
					End If
				End If
			End If
		Next 
		
		' For example, a fraction of .48 to raise against .60 to lower compares 0.02 with 0.10,
		' and the .48 row becomes the next whole number. On a tie the lower option wins. Rows up
		' to 8, and the default row 0 when nothing qualifies, are never changed.
		If dbl5050 - closestLessCr < closestAddCr - dbl5050 And row_LessAo > 8 Then
			msfg.TextMatrix(row_LessAo, colCrAo) = currformat(Int(val_clear_coma(msfg.TextMatrix(row_LessAo, colCrAo)) + 0.5) + 1 & ".00", True, "", False, False)
			filling_msfgroundoff(msfg.TextMatrix(row_LessAo, col_Ao), msfg.TextMatrix(row_LessAo, col_Cr), msfg.TextMatrix(row_LessAo, 11), True, False)
		Else
			If row_addAo > 8 Then
				' For a fraction of at least .5, Int(x+0.5)-1 is the integer part of x, so 20.70
				' becomes 20.
				msfg.TextMatrix(row_addAo, colLessCrAo) = currformat(Int(val_clear_coma(msfg.TextMatrix(row_addAo, colLessCrAo)) + 0.5) - 1 & ".00", True, "", False, False)
				filling_msfgroundoff(msfg.TextMatrix(row_addAo, col_Ao), msfg.TextMatrix(row_addAo, col_Cr), msfg.TextMatrix(row_addAo, 11), True, False)
			End If
		End If
		Exit Sub
ErrPart: 
		msglog(Err.Description & Space(10) & "adjustRoundoff", False, True)
	End Sub
	
	''' <summary>
	''' Applies to every eligible row in any index group, not only groups 3 to 6, and rounds both
	''' columns half up.
	''' </summary>
	Private Sub removedecimal(ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef PrevYearFlag As Boolean = False)
		On Error GoTo ErrPart
		Dim col_Cr As Byte
		Dim col_Ao As Byte
		If PrevYearFlag Then
			col_Cr = 2
			col_Ao = 1
		Else
			col_Cr = 9
			col_Ao = 8
		End If
		
		Dim diffCrAO As Integer
		For i As Integer = msfg.Rows - 1 To 0 Step -1
			If IsNormalIndex(msfg.TextMatrix(i, 11)) And UCase(msfg.TextMatrix(i, 18)) = "N" Then
				If InStr(msfg.TextMatrix(i, col_Ao), ".") > 0 Then
					' The digits after the point are read as an integer, for example "12.40" gives
					' 40. A row is logged only when these digits are not zero.
					diffCrAO = Val(Mid(msfg.TextMatrix(i, col_Ao), InStr(msfg.TextMatrix(i, col_Ao), ".") + 1))
					msfg.TextMatrix(i, col_Ao) = currformat(Int(val_clear_coma(msfg.TextMatrix(i, col_Ao)) + 0.5), True, "", False, False)
				End If
				If diffCrAO > 0 Then
					' This runs after each column is rounded, so a row with fractions in both
					' columns is logged twice. The reset keeps a value from one column or row from
					' being carried into the next.
					filling_msfgroundoff(msfg.TextMatrix(i, col_Ao), msfg.TextMatrix(i, col_Cr), msfg.TextMatrix(i, 11), True, False)
					diffCrAO = 0
				End If
				If InStr(msfg.TextMatrix(i, col_Cr), ".") > 0 Then
					diffCrAO = Val(Mid(msfg.TextMatrix(i, col_Cr), InStr(msfg.TextMatrix(i, col_Cr), ".") + 1))
					msfg.TextMatrix(i, col_Cr) = currformat(Int(val_clear_coma(msfg.TextMatrix(i, col_Cr)) + 0.5), True, "", False, False)
				End If
				If diffCrAO > 0 Then
					filling_msfgroundoff(msfg.TextMatrix(i, col_Ao), msfg.TextMatrix(i, col_Cr), msfg.TextMatrix(i, 11), True, False)
					diffCrAO = 0
				End If
			End If
		Next 
		Exit Sub
ErrPart: 
		msglog(Err.Description & Space(10) & "removedecimal", False, True)
	End Sub
End Class
