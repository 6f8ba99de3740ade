' Copies the child accounts of one trial-balance row from MSFgTrialBalAdj into the schedule grid
' MsfgSch, one or two levels deep, with current and previous amounts signed by the credit or debit
' side. Depth is the count of dots in column 11. A direct child marked "Y" in column 18 opens a
' group whose amount is written back only when the next direct child, or the end of the block,
' closes it. StrProvLess, OldAmount, StrPreFixParent and Stack_Narr_Index carry that open group
' across iterations. It ends with a total row or tag and returns the last consumed row index.
Option Strict Off
Option Explicit On
Imports TelvaNix.FSUTIL
Imports TelvaNix.ModFunctions
Imports TelvaNix.ModTrialBalance
Imports TelvaNix.ModProcessFormula
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' TB_Row is the parent row. typeCol "CR" or "DR" selects which of columns 8/9 and 1/2 counts
	''' as plus. StrAmount and StrOldAmount feed the closing total row, and StrAmount comes back
	''' formatted through ByRef. ShowNegative "LESS" turns on the negative-account and child-moving
	''' helpers.
	''' </summary>
	Private Function SchSingleLevel2(ByRef TB_Row As Integer, ByRef typestr As String, ByRef typeCol As String, ByRef StrAmount As String, ByVal ShowNegative As String, ByRef StrOldAmount As String) As Integer
		' Any runtime error jumps to gErr, which logs it; the function then returns 0 unless the
		' return value was already set.
		On Error GoTo gErr
		
		Dim StrTotalIndex, StrFormulaPlusString As String
		Dim chklength, atmoct, chk_length_today, i, count As Integer
		Dim j, k As Integer
		Dim narrstr() As String
		Dim nar_index As Integer
		Dim ucred, udebit, chk_credit, chk_debit As Integer
		Dim Stack_Narr_Index As Integer
		Dim DebNegSign, CredNegSign As Double
		Dim str_dfp As Double
		Dim StrProvLess As Boolean
		Dim str_total_say As String
		Dim dfp As String
		Dim dfdp As String
		Dim FormulaTBIndex As String
		Dim OldAmount As String
		Dim Long_Child_Exist As Boolean
		Dim BelowAddition As Integer
		Dim brac As Integer
		Dim Grp_Row As Integer
		Dim partypestr As Integer
		Dim DebitString As String
		Dim a_len As Integer
		Dim par_level, cur_level, par_row, grp_head_row As Integer
		Dim StrPreFixParent As String
		
		StrPreFixParent = ""
		
		OldAmount = ""
		Stack_Narr_Index = -1
		' For "CR" the current amount is column 9 minus column 8 and the previous amount is column
		' 2 minus column 1; "DR" reverses both, so a balance on the schedule's own side comes out
		' positive.
		If UCase(typeCol) = "CR" Then
			chk_credit = 9
			chk_debit = 8
			ucred = 2
			udebit = 1
		ElseIf UCase(typeCol) = "DR" Then 
			chk_credit = 8
			chk_debit = 9
			ucred = 1
			udebit = 2
		End If
		' The index of the last schedule row that existed before this call is later passed to
		' HandleNegativeAccountInSCHL.
		chk_length_today = MsfgSch.Rows
		StrProvLess = False
		StrTotalIndex = Replace(MSFgTrialBalAdj.get_TextMatrix(TB_Row, 6), "+", "",  ,  1)
		If InStr(1, Trim(StrTotalIndex), "-") = 1 Then
			StrTotalIndex = Replace(StrTotalIndex, "-", "",  ,  1)
		End If
		atmoct = Len(StrTotalIndex) - Len(Trim(StrTotalIndex))
		atmoct = atmoct - 8
		partypestr = 0
		' par_level is the number of dots in the parent's index; for example "2.4" gives 3 - 2 =
		' 1.
		str_total_say = Trim(MSFgTrialBalAdj.get_TextMatrix(TB_Row, 11))
		chklength = Len(str_total_say)
		str_dfp = Len(Replace(str_total_say, ".", ""))
		par_level = chklength - str_dfp
		
		' Walks forward through the parent's descendants. The first row at or above the parent's
		' depth ends the block, and rows more than two levels deeper are passed over.
		For i = TB_Row + 1 To MSFgTrialBalAdj.Rows - 1
			' A row whose column 11 reads numerically as 8 also ends the scan.
			If Val(MSFgTrialBalAdj.get_TextMatrix(i, 11)) = 8 Then Exit For
			
			dfp = Trim(MSFgTrialBalAdj.get_TextMatrix(i, 11))
			chklength = Len(dfp)
			str_dfp = Len(Replace(dfp, ".", ""))
			
			cur_level = chklength - str_dfp
			If cur_level > (par_level) Then
				If Not (cur_level > (par_level + 2)) Then
					' Only rows with text in any of the four amount columns reach the schedule.
					' Each gets a new bottom row carrying the type, the trial-balance index and
					' its argument string.
					If Trim(MSFgTrialBalAdj.get_TextMatrix(i, chk_credit)) <> "" Or Trim(MSFgTrialBalAdj.get_TextMatrix(i, chk_debit)) <> "" Or Trim(MSFgTrialBalAdj.get_TextMatrix(i, ucred)) <> "" Or Trim(MSFgTrialBalAdj.get_TextMatrix(i, udebit)) <> "" Then 
						MsfgSch.AddItem("")
						
						MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTypeCol, typestr)
						MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol, MSFgTrialBalAdj.get_TextMatrix(i, 11))
						Call CallCheckAndAddArgumentsToBS(MSFgTrialBalAdj, MsfgSch, i, 21, MsfgSch.Rows - 1, SchOrgNumCol)
						' partypestr counts added rows not flagged AVOIDAMTINTOTAL=YES. It later
						' chooses between a separate total row (two or more) and a total tag on
						' the last row (exactly one).
						If getArgColVal("AVOIDAMTINTOTAL", MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol)) <> "YES" Then
							partypestr = partypestr + 1
						End If
						' Strips the first "+" and a leading "-" from the description before its
						' spaces are measured.
						dfp = Replace(MSFgTrialBalAdj.get_TextMatrix(i, 6), "+", "",  ,  1)
						If InStr(1, Trim(dfp), "-") = 1 Then
							dfp = Replace(dfp, "-", "",  ,  1)
						End If
						' Spaces beyond 8 (Trim removes both ends) set the indent, with at least
						' two spaces from 8 up. For example, 10 spaces give a_len 2 and three
						' spaces; 8 or 9 give two; fewer than 8 give none.
						a_len = Len(dfp) - Len(Trim(dfp))
						a_len = a_len - 8
						If (a_len = 0) Then a_len = 1
						While a_len >= 0
							MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchDespCol) & " ")
							a_len = a_len - 1
						End While
						MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchDespCol) & Trim(dfp))
						' Both current-amount cells are normalised in the trial-balance grid
						' itself before being read, so this call rewrites MSFgTrialBalAdj as well.
						MSFgTrialBalAdj.set_TextMatrix(i, chk_credit, CheckForDecimal(MSFgTrialBalAdj.get_TextMatrix(i, chk_credit)))
						MSFgTrialBalAdj.set_TextMatrix(i, chk_debit, CheckForDecimal(MSFgTrialBalAdj.get_TextMatrix(i, chk_debit)))
						DebNegSign = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.get_TextMatrix(i, chk_credit)), True))
						CredNegSign = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.get_TextMatrix(i, chk_debit)), True))
						' dfdp is a String holding the signed difference; for example, 500 on the
						' plus side and 200 on the other give "300". Only a non-negative result is
						' formatted with the row's arguments.
						dfdp = DebNegSign - CredNegSign
						If (Val(dfdp) < 0) Then
							dfdp = CheckForDecimal(dfdp)
						Else 
							dfdp = CheckForDecimal(dfdp, , MSFgTrialBalAdj.get_TextMatrix(i, 21))
						End If
						
						' DebitString is the previous-period difference, built the same way from
						' columns 1 and 2.
						DebitString = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.get_TextMatrix(i, ucred)), True)) - Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.get_TextMatrix(i, udebit)), True))
						' A direct child resets count, so the next deeper row is recognised as the
						' first sub-row of this child.
						If cur_level = (par_level + 1) Then
							count = 0
							' A new direct child closes the group opened by the previous "Y"
							' child. First find the last schedule row whose index lies directly
							' under StrPreFixParent, ignoring narration rows tagged "*N".
							If StrProvLess Then
								k = MsfgSch.Rows - 2
								While k >= 0
									If StrPreFixParent & "." = Mid(Trim(MsfgSch.get_TextMatrix(k, SchTBIndexCol)), 1, InStrRev(Trim(MsfgSch.get_TextMatrix(k, SchTBIndexCol)), ".", -1,  )) And InStr(1, MsfgSch.get_TextMatrix(k, SchTBIndexCol), "*N") = 0 Then
										Exit While
									End If
									k = k - 1
								End While
								' From there, scan upward (stopping before row 0) for a
								' non-heading row with text in the column left of SchRsCol; the
								' held amount goes there. If this scan finds nothing, the row from
								' the first search is used; if that search also failed, k is -1
								' and nothing is written.
								atmoct = k
								While atmoct >= 1
									If InStr(1, Trim(MsfgSch.get_TextMatrix(atmoct, 1)), "#SCHHEAD$", CompareMethod.Text) = 0 Then
										If Trim(MsfgSch.get_TextMatrix(atmoct, SchRsCol - 1)) <> "" Then
											k = atmoct
											Exit While
										End If
									End If
									atmoct = atmoct - 1
								End While
								If k <> - 1 Then
									MsfgSch.set_TextMatrix(k, SchRsCol, OldAmount)
									' Rows tagged "#LESS$YES|" receive the amount with its sign
									' reversed, then reformatted.
									If InStr(1, MsfgSch.get_TextMatrix(k, SchOrgNumCol), "#LESS$YES|") > 0 Then
										MsfgSch.set_TextMatrix(k, SchRsCol, Val(CheckForDecimal(MsfgSch.get_TextMatrix(k, SchRsCol), True)) * - 1)
										MsfgSch.set_TextMatrix(k, SchRsCol, CheckForDecimal(MsfgSch.get_TextMatrix(k, SchRsCol)))
									End If
									' When a second amount column is in use, its number is
									' recorded on the row under "#INLINE$".
									If SchRsCol1 > 0 Then
										MsfgSch.set_TextMatrix(k, SchOrgNumCol, MsfgSch.get_TextMatrix(k, SchOrgNumCol) & "#INLINE$" & SchRsCol1 & "|")
									End If
								End If
								
								' Colors the SchRsCol cell of the row just before the new child.
								MsfgSch.Row = MsfgSch.Rows - 2
								MsfgSch.RowSel = MsfgSch.Rows - 2
								MsfgSch.Col = SchRsCol
								MsfgSch.ColSel = SchRsCol
								MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
								
								StrProvLess = False
								' A group-end narration held from the closed group is inserted
								' directly after that group's last child row. Each line gets one
								' space more than the row above it (two if that row has none) and
								' is tagged with the header's index plus "*N".
								If Stack_Narr_Index <> - 1 Then
									StrFormulaPlusString = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.get_TextMatrix(Stack_Narr_Index, 21)))
									FormulaTBIndex = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.get_TextMatrix(Stack_Narr_Index, 21)))
									If Trim(StrFormulaPlusString) <> "" And UCase(Trim(FormulaTBIndex)) = NarrationOptionGrpEnd Then
										k = MsfgSch.Rows - 2
										While k >= 0
											If Mid(MsfgSch.get_TextMatrix(k, SchTBIndexCol), 1, InStrRev(MsfgSch.get_TextMatrix(k, SchTBIndexCol), ".", -1,  )) = StrPreFixParent & "." Then
												Grp_Row = k + 1
												Exit While
											End If
											k = k - 1
										End While
										GetNarrationStringArr(Trim(StrFormulaPlusString), narrstr, FormulaTBIndex)
										For nar_index = 0 To UBound(narrstr)
											' Each line is inserted at Grp_Row and Grp_Row then
											' advances, so the lines keep their order.
											MsfgSch.AddItem("", Grp_Row)
											chklength = Len(MsfgSch.get_TextMatrix(Grp_Row - 1, SchDespCol)) - Len(Trim(MsfgSch.get_TextMatrix(Grp_Row - 1, SchDespCol)))
											If (chklength = 0) Then chklength = 1
											While chklength >= 0
												MsfgSch.set_TextMatrix(Grp_Row, SchDespCol, MsfgSch.get_TextMatrix(Grp_Row, SchDespCol) & " ")
												chklength = chklength - 1
											End While
											MsfgSch.set_TextMatrix(Grp_Row, SchDespCol, MsfgSch.get_TextMatrix(Grp_Row, SchDespCol) & narrstr(nar_index))
											MsfgSch.set_TextMatrix(Grp_Row, SchTypeCol, typestr)
											MsfgSch.set_TextMatrix(Grp_Row, SchTBIndexCol, Trim(MSFgTrialBalAdj.get_TextMatrix(Stack_Narr_Index, 11)) & "*N")
											MsfgSch.Row = (Grp_Row)
											MsfgSch.Col = SchDespCol
											MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
											MsfgSch.CellFontSize = 8
											Grp_Row = Grp_Row + 1
										Next 
										
									End If
								End If
								' Cleared whether or not anything was inserted, so a held
								' narration is used at most once.
								Stack_Narr_Index = -1
							End If
							
							' A "Y" child opens a group. Its previous amount is shown now, but its
							' current amount is held in OldAmount for the row found when the group
							' closes.
							If UCase(Trim(MSFgTrialBalAdj.get_TextMatrix(i, 18))) = "Y" Then
								StrProvLess = True
								' When the formatted previous difference is blank,
								' SchEmptyAmountMakeZero with the row's arguments supplies the
								' value.
								If Trim(GetNegetiveAmt(DebitString)) <> "" Then
									MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol, GetNegetiveAmt(DebitString))
								Else 
									MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol, SchEmptyAmountMakeZero(MSFgTrialBalAdj.get_TextMatrix(i, 21), 1))
								End If
								Stack_Narr_Index = -1
								StrFormulaPlusString = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.get_TextMatrix(i, 21)))
								FormulaTBIndex = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.get_TextMatrix(i, 21)))
								' Narration needs both NARRTEXT and NARROPT, and both are recorded
								' in the schedule row's argument string.
								If Trim(FormulaTBIndex) <> "" And Trim(StrFormulaPlusString) <> "" Then
									Call GetNarrationStringArr(Trim(StrFormulaPlusString), narrstr, FormulaTBIndex)
									MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & "#NARRTEXT$" & Trim(StrFormulaPlusString) & "|#NARROPT$" & Trim(FormulaTBIndex) & "|")
									' Below-name lines are added after the row, and Rows - 2 -
									' nar_index always points back at the account row for the
									' indent. With the account at row 10, the first line is row 11
									' and reads row 10; the second is row 12 and again reads row
									' 10.
									If UCase(Trim(FormulaTBIndex)) = NarrationOptionBelowName Then
										For nar_index = 0 To UBound(narrstr)
											MsfgSch.AddItem("")
											chklength = Len(MsfgSch.get_TextMatrix(MsfgSch.Rows - 2 - nar_index, SchDespCol)) - Len(Trim(MsfgSch.get_TextMatrix(MsfgSch.Rows - 2 - nar_index, SchDespCol)))
											If (chklength = 0) Then chklength = 1
											While chklength >= 0
												MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchDespCol) & " ")
												chklength = chklength - 1
											End While
											MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchDespCol) & narrstr(nar_index))
											MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTypeCol, typestr)
											MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol, Trim(MSFgTrialBalAdj.get_TextMatrix(i, 11)) & "*N")
											' The color goes to the row just before the new line,
											' and the font size to the new line itself.
											MsfgSch.Row = MsfgSch.Rows - 2
											MsfgSch.Col = SchDespCol
											MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
											MsfgSch.Row = MsfgSch.Rows - 1
											MsfgSch.CellFontSize = 8
										Next 
									ElseIf UCase(Trim(FormulaTBIndex)) = NarrationOptionAlongWithDesc Then 
										' Along-with-desc appends only the first narration string
										' to the description.
										MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchDespCol) & narrstr(0))
									Else
										' Any other option, such as group end, is held until this
										' group closes.
										Stack_Narr_Index = i
										Grp_Row = MsfgSch.Rows - 1
									End If
								End If
								' Held here and written when the group closes.
								OldAmount = dfdp
								StrPreFixParent = Trim(MSFgTrialBalAdj.get_TextMatrix(i, 11))
								Long_Child_Exist = True
								' When the previous amount is non-zero, look ahead at the deeper
								' rows. If there is at least one and none has a positive value in
								' column 8 or 9, the loop resumes at row k and skips them all.
								' Rows with only negative amounts count as empty here.
								If Val(GetNegetiveAmt(DebitString, True)) <> 0 Then
									k = i + 1
									While k <= MSFgTrialBalAdj.Rows - 1
										If Len(Trim(MSFgTrialBalAdj.get_TextMatrix(k, 11))) - Len(Replace(Trim(MSFgTrialBalAdj.get_TextMatrix(k, 11)), ".", "")) > cur_level Then
											If Val(MSFgTrialBalAdj.get_TextMatrix(k, 9)) > 0 Or Val(MSFgTrialBalAdj.get_TextMatrix(k, 8)) > 0 Then
												Long_Child_Exist = True
												Exit While
											End If
											Long_Child_Exist = False
										Else
											Exit While
										End If
										k = k + 1
									End While
									If Long_Child_Exist = False Then
										i = k - 1
									End If
								End If
							ElseIf UCase(Trim(MSFgTrialBalAdj.get_TextMatrix(i, 18))) = "N" Then 
								' An "N" child is a plain line, and its current amount goes to
								' SchRsCol now. When the difference is blank,
								' SchEmptyAmountMakeZero code 8 is tried first; code 9 replaces it
								' only when code 8 does not give "0".
								If Trim(dfdp) <> "" Then
									MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchRsCol, dfdp)
								Else
									MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchRsCol, SchEmptyAmountMakeZero(MSFgTrialBalAdj.get_TextMatrix(i, 21), 8))
									If MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchRsCol) <> "0" Then
										MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchRsCol, SchEmptyAmountMakeZero(MSFgTrialBalAdj.get_TextMatrix(i, 21), 9))
									End If
								End If
								If Trim(GetNegetiveAmt(DebitString)) <> "" Then
									MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol, GetNegetiveAmt(DebitString))
								Else
									MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol, SchEmptyAmountMakeZero(MSFgTrialBalAdj.get_TextMatrix(i, 21), 1))
								End If
								StrFormulaPlusString = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.get_TextMatrix(i, 21)))
								FormulaTBIndex = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.get_TextMatrix(i, 21)))
								If Trim(StrFormulaPlusString) <> "" And Trim(FormulaTBIndex) <> "" Then
									GetNarrationStringArr(Trim(StrFormulaPlusString), narrstr, FormulaTBIndex)
									MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & "#NARRTEXT$" & Trim(StrFormulaPlusString) & "|#NARROPT$" & Trim(FormulaTBIndex) & "|")
									' For these rows only below-name and along-with-desc are acted
									' on; any other option is neither shown nor held.
									If UCase(Trim(FormulaTBIndex)) = NarrationOptionBelowName Then
										For nar_index = 0 To UBound(narrstr)
											MsfgSch.AddItem("")
											chklength = Len(MsfgSch.get_TextMatrix(MsfgSch.Rows - 2 - nar_index, SchDespCol)) - Len(Trim(MsfgSch.get_TextMatrix(MsfgSch.Rows - 2 - nar_index, SchDespCol)))
											If (chklength = 0) Then chklength = 1
											' This loop stops at > 0, so each line gets as many
											' spaces as the account row has (at least one), one
											' fewer than for group headers.
											While chklength > 0
												MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchDespCol) & " ")
												chklength = chklength - 1
											End While
											MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchDespCol) & narrstr(nar_index))
											MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTypeCol, typestr)
											MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol, Trim(MSFgTrialBalAdj.get_TextMatrix(i, 11)) & "*N")
											MsfgSch.Row = (MsfgSch.Rows - 1)
											MsfgSch.Col = SchDespCol
											MsfgSch.CellFontSize = 8
										Next 
									ElseIf UCase(Trim(FormulaTBIndex)) = NarrationOptionAlongWithDesc Then 
										MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchDespCol) & narrstr(0))
									End If
								End If
							End If
							' Negative accounts get extra handling only when the parent sits at
							' depth 1.
							If ShowNegative = "LESS" And par_level = 1 Then
								Call HandleNegativeAccountInSCHL(MsfgSch, SchDespCol, SchRsCol, PrevSchDrCol, MsfgSch.Rows - 1, Replace(dfdp, ",", ""), "SCHSINGLE2", chk_length_today - 1, typestr, Trim(MSFgTrialBalAdj.get_TextMatrix(i, 11)))
							End If
						ElseIf cur_level = (par_level + 2) Then 
							' A grandchild's amount goes to the second column SchRsCol1, with the
							' same fallbacks as a direct child.
							If Trim(dfdp) <> "" Then
								MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchRsCol1, dfdp)
							Else
								MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchRsCol1, SchEmptyAmountMakeZero(MSFgTrialBalAdj.get_TextMatrix(i, 21), 8))
								If MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchRsCol1) <> "0" Then
									MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchRsCol1, SchEmptyAmountMakeZero(MSFgTrialBalAdj.get_TextMatrix(i, 21), 9))
								End If
							End If
							
							If Trim(GetNegetiveAmt(DebitString)) <> "" Then
								MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol, GetNegetiveAmt(DebitString))
							Else
								MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol, SchEmptyAmountMakeZero(MSFgTrialBalAdj.get_TextMatrix(i, 21), 1))
							End If
							' BelowAddition remembers the grandchild's own row before any
							' narration lines are appended.
							BelowAddition = MsfgSch.Rows - 1
							StrFormulaPlusString = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.get_TextMatrix(i, 21)))
							FormulaTBIndex = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.get_TextMatrix(i, 21)))
							If Trim(StrFormulaPlusString) <> "" And Trim(FormulaTBIndex) <> "" Then
								GetNarrationStringArr(Trim(StrFormulaPlusString), narrstr, FormulaTBIndex)
								MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & "#NARRTEXT$" & Trim(StrFormulaPlusString) & "|#NARROPT$" & Trim(FormulaTBIndex) & "|")
								If UCase(Trim(FormulaTBIndex)) = NarrationOptionBelowName Then
									For nar_index = 0 To UBound(narrstr)
										MsfgSch.AddItem("")
										chklength = Len(MsfgSch.get_TextMatrix(MsfgSch.Rows - 2 - nar_index, SchDespCol)) - Len(Trim(MsfgSch.get_TextMatrix(MsfgSch.Rows - 2 - nar_index, SchDespCol)))
										If (chklength = 0) Then chklength = 1
										While chklength > 0
											MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchDespCol) & " ")
											chklength = chklength - 1
										End While
										MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchDespCol) & narrstr(nar_index))
										MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTypeCol, typestr)
										MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol, Trim(MSFgTrialBalAdj.get_TextMatrix(i, 11)) & "*N")
										MsfgSch.Row = (MsfgSch.Rows - 1)
										MsfgSch.Col = SchDespCol
										MsfgSch.CellFontSize = 8
									Next 
								ElseIf UCase(Trim(FormulaTBIndex)) = NarrationOptionAlongWithDesc Then 
									MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchDespCol) & narrstr(0))
								End If
							End If
							' On the first grandchild after a direct child, search upward for the
							' row whose index is this index minus its last segment; for example
							' "1.2.3" looks for "1.2". That row is colored across all columns,
							' tagged "#ISGRP$YES|" and loses its previous amount.
							count = count + 1
							If (count = 1) Then
								grp_head_row = -1
								For j = (BelowAddition - 1) To 0 Step -1
									If Trim(MsfgSch.get_TextMatrix(j, SchTBIndexCol)) & "." = Mid(Trim(MsfgSch.get_TextMatrix(BelowAddition, SchTBIndexCol)), 1, InStrRev(Trim(MsfgSch.get_TextMatrix(BelowAddition, SchTBIndexCol)), ".", -1,  )) Then
										grp_head_row = j
										Exit For
									End If
								Next 
								If grp_head_row <> -1 Then
								MsfgSch.Row = grp_head_row
								MsfgSch.Col = 0
								MsfgSch.ColSel = MsfgSch.Cols - 1
								MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
								MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
								MsfgSch.set_TextMatrix(grp_head_row, SchOrgNumCol, MsfgSch.get_TextMatrix(grp_head_row, SchOrgNumCol) & "#ISGRP$YES|")
								MsfgSch.set_TextMatrix(grp_head_row, PrevSchDrCol, "")
								End If
							End If
							' With "LESS", MoveChildUnderParent runs for every grandchild, not
							' only the first.
							If ShowNegative = "LESS" Then
								Call MoveChildUnderParent(MsfgSch, SchTBIndexCol, BelowAddition, SchRsCol1, PrevSchDrCol)
							End If
						End If
					End If
				End If
			Else
				Exit For
			End If
		Next 
		
		' After the scan, a group still open is closed the same way, except the search starts at
		' the last row, since no new child follows.
		If StrProvLess Then
			k = MsfgSch.Rows - 1
			While k >= 0
				If StrPreFixParent & "." = Mid(Trim(MsfgSch.get_TextMatrix(k, SchTBIndexCol)), 1, InStrRev(Trim(MsfgSch.get_TextMatrix(k, SchTBIndexCol)), ".", -1,  )) And InStr(1, MsfgSch.get_TextMatrix(k, SchTBIndexCol), "*N") = 0 Then
					Exit While
				End If
				k = k - 1
			End While
			atmoct = k
			While atmoct >= 1
				If InStr(1, Trim(MsfgSch.get_TextMatrix(atmoct, 1)), "#SCHHEAD$", CompareMethod.Text) = 0 Then
					If Trim(MsfgSch.get_TextMatrix(atmoct, SchRsCol - 1)) <> "" Then
						k = atmoct
						Exit While
					End If
				End If
				atmoct = atmoct - 1
			End While
			If k <> - 1 Then
				MsfgSch.set_TextMatrix(k, SchRsCol, OldAmount)
				If InStr(1, MsfgSch.get_TextMatrix(k, SchOrgNumCol), "#LESS$YES|") > 0 Then
					MsfgSch.set_TextMatrix(k, SchRsCol, Val(CheckForDecimal(MsfgSch.get_TextMatrix(k, SchRsCol), True)) * - 1)
					MsfgSch.set_TextMatrix(k, SchRsCol, CheckForDecimal(MsfgSch.get_TextMatrix(k, SchRsCol)))
				End If
				If SchRsCol1 > 0 Then
					MsfgSch.set_TextMatrix(k, SchOrgNumCol, MsfgSch.get_TextMatrix(k, SchOrgNumCol) & "#INLINE$" & SchRsCol1 & "|")
				End If
			End If
			
			
			' par_row is the schedule row of the open group's parent, found by cutting the last
			' segment off StrPreFixParent. That index always has a dot because its depth is
			' par_level + 1. If no row matches, par_row stays -1 and the subtotal search starts at
			' row 0.
			par_row = - 1
			For brac = MsfgSch.Rows - 1 To 0 Step -1
				If Trim(Mid(StrPreFixParent, 1, InStrRev(StrPreFixParent, ".", -1,  ) - 1)) = Trim(MsfgSch.get_TextMatrix(brac, SchTBIndexCol)) Then
					par_row = brac
					Exit For
				End If
			Next 
			' The first row after the parent tagged SUBTOTAL=POSITIVE receives calcTotalLess over
			' the rows between the parent and it.
			Dim SubTotalStartRow As Integer = - 1
			For j = par_row + 1 To MsfgSch.Rows - 1
				If UCase(getArgColVal("SUBTOTAL", Trim(MsfgSch.get_TextMatrix(j, SchOrgNumCol)))) = "POSITIVE" Then
					SubTotalStartRow = j
					Exit For
				End If
			Next 
			If SubTotalStartRow <> - 1 Then
				MsfgSch.set_TextMatrix(SubTotalStartRow, SchRsCol, calcTotalLess(MsfgSch, SchRsCol, par_row + 1, SubTotalStartRow - 1))
				MsfgSch.set_TextMatrix(SubTotalStartRow, SchRsCol, CheckForDecimal(MsfgSch.get_TextMatrix(SubTotalStartRow, SchRsCol)))
			End If
			
			StrProvLess = False
			
			' A group-end narration held for the last group is inserted after its last child row,
			' as in the loop.
			If Stack_Narr_Index <> - 1 Then
				StrFormulaPlusString = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.get_TextMatrix(Stack_Narr_Index, 21)))
				FormulaTBIndex = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.get_TextMatrix(Stack_Narr_Index, 21)))
				If Trim(StrFormulaPlusString) <> "" And UCase(Trim(FormulaTBIndex)) = NarrationOptionGrpEnd Then
					k = MsfgSch.Rows - 1
					While k >= 0
						If Mid(MsfgSch.get_TextMatrix(k, SchTBIndexCol), 1, InStrRev(MsfgSch.get_TextMatrix(k, SchTBIndexCol), ".", -1,  )) = StrPreFixParent & "." Then
							Grp_Row = k + 1
							Exit While
						End If
						k = k - 1
					End While
					
					GetNarrationStringArr(Trim(StrFormulaPlusString), narrstr, FormulaTBIndex)
					For nar_index = 0 To UBound(narrstr)
						MsfgSch.AddItem("", Grp_Row)
						chklength = Len(MsfgSch.get_TextMatrix(Grp_Row - 1, SchDespCol)) - Len(Trim(MsfgSch.get_TextMatrix(Grp_Row - 1, SchDespCol)))
						If (chklength = 0) Then chklength = 1
						While chklength >= 0
							MsfgSch.set_TextMatrix(Grp_Row, SchDespCol, MsfgSch.get_TextMatrix(Grp_Row, SchDespCol) & " ")
							chklength = chklength - 1
						End While
						MsfgSch.set_TextMatrix(Grp_Row, SchDespCol, MsfgSch.get_TextMatrix(Grp_Row, SchDespCol) & narrstr(nar_index))
						MsfgSch.set_TextMatrix(Grp_Row, SchTypeCol, typestr)
						MsfgSch.set_TextMatrix(Grp_Row, SchTBIndexCol, Trim(MSFgTrialBalAdj.get_TextMatrix(Stack_Narr_Index, 11)) & "*N")
						MsfgSch.Row = (Grp_Row)
						MsfgSch.Col = SchDespCol
						MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
						MsfgSch.CellFontSize = 8
						Grp_Row = Grp_Row + 1
					Next 
					
				End If
			End If
			Stack_Narr_Index = -1
		End If
		
		' After Exit For, i is the stopping row, so the last consumed row is returned; for
		' example, stopping at row 15 returns 14. If the loop ran to the end, i equals Rows and
		' the last row index is returned.
		SchSingleLevel2 = i - 1
		' Two or more counted rows get a separate total row holding StrAmount and StrOldAmount; a
		' single counted row is only tagged as the group total.
		If partypestr > 1 Then
			MsfgSch.AddItem("")
			MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, "")
			
			MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTypeCol, typestr)
			
			' Both branches format the same way. Because StrAmount is ByRef, the caller sees the
			' formatted value.
			StrAmount = GetNegetiveAmt(StrAmount, True)
			If Val(StrAmount) < 0 Then
				StrAmount = CheckForDecimal(StrAmount)
			Else
				StrAmount = CheckForDecimal(StrAmount)
			End If
			
			MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol, GetNegetiveAmt(StrOldAmount))
			
			MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchRsCol, StrAmount)
			MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & "#TOTAL$END|#TOTALCOLUMN$" & SchRsCol & "|")
			MsfgSch.Row = MsfgSch.Rows - 1
			MsfgSch.RowSel = MsfgSch.Rows - 1
			MsfgSch.Col = 0
			MsfgSch.ColSel = MsfgSch.Cols - 1
			MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		ElseIf partypestr = 1 Then 
			MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & "#TOTAL$GRP|#TOTALCOLUMN$" & SchRsCol & "|")
		End If
		
		' A group-end narration on the parent itself is appended after everything else, without
		' indentation.
		StrFormulaPlusString = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.get_TextMatrix(TB_Row, 21)))
		FormulaTBIndex = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.get_TextMatrix(TB_Row, 21)))
		If UCase(Trim(FormulaTBIndex)) = NarrationOptionGrpEnd And Trim(StrFormulaPlusString) <> "" Then
			
			Call GetNarrationStringArr(Trim(StrFormulaPlusString), narrstr, FormulaTBIndex)
			For nar_index = 0 To UBound(narrstr)
				MsfgSch.AddItem("")
				MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, "")
				MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchDespCol, MsfgSch.get_TextMatrix(MsfgSch.Rows - 1, SchDespCol) & narrstr(nar_index))
				MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTypeCol, typestr)
				MsfgSch.set_TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol, Trim(MSFgTrialBalAdj.get_TextMatrix(TB_Row, 11)) & "*N")
				MsfgSch.Row = (MsfgSch.Rows - 1)
				MsfgSch.Col = SchDespCol
				MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
				MsfgSch.CellFontSize = 8
			Next 
		End If
		Exit Function
		
' Logs the message with the function name and does not rethrow.
gErr: 
		msglog(Err.Description & Space(10) & "SchSingleLevel2", False, True)
	End Function
End Class
