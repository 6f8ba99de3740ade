' Flattens the rows of a screen-definition grid into report rows in MSFG_report, then writes the
' report to the database unless the caller asks it not to. A first pass over rows 20 onward
' evaluates each row's formulas and decides whether the row is shown. For each shown row it
' gathers up to five text slots, a value-column list, a typeface string and a control code, and
' appends one report row; rows linked to a full sub-window hand their content to
' subwindowtodatabase instead. A second pass appends the schedule blocks that the first pass
' tagged with "\SCHEDULE" in column 29. The module-level frow is set to the current row around
' each formula evaluation and restored afterwards, and printflag ends as 1 on success (unless
' already 3) or 2 on error.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction2
	
	''' <summary>
	''' msfg1 is only read here apart from its columns 29 and 32. MSFG_report is rebuilt from
	''' scratch, and Msfg_reportmorcols is cleared and then passed to subwindowtodatabase.
	''' bForPrintMoreCol = 1 turns on the extra-column Excel export, and DoNotWriteToDB skips the
	''' final database write.
	''' </summary>
	Public Sub gridtodatabase(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef MSFG_report As AxwingridCAERPV1.Axwingrid, ByRef Msfg_reportmorcols As AxwingridCAERPV1.Axwingrid, Optional ByVal bForPrintMoreCol As Byte = 0, Optional ByRef DoNotWriteToDB As Boolean = False)
		
		' Any runtime error jumps to L8, which logs the error, unloads a temporary grid if one is
		' loaded and sets printflag to 2; report rows already added stay in the grids.
		On Error GoTo L8
		
		Dim darr() As String
		Dim strformula, lef, rig, strtitle As String
		Dim k As Byte
		Dim curr As String
		Dim lucknow, formulalen, nextsep As Integer
		Dim s_file As String
		Dim curschn As Integer
		Dim r, jo, jj, jo1, pos As Integer
		Dim two, one As String
		Dim ind As Integer
		Dim formulalist, align, tovalue As String
		Dim control As String
		Dim StrLFIELD As String
		Dim grid As AxwingridCAERPV1.Axwingrid
		Dim newindex, hold, hold1 As Integer
		Dim ijo, index As Integer
		Dim arr() As String
		Dim commapos As Integer
		Dim kkk As Integer
		Dim cntform, cntrow As Integer
		Dim retrival As Boolean
		Dim cntsch, schrow, tnr As Integer
		Dim fullshrcapwhenoheadfull As Boolean
		Dim maxrw As Integer
		Dim schedule As Boolean
		Dim cntsch1 As Integer
		Dim lp As Integer
		Dim StrSchHead As String
		Dim whichrow As String
		Dim intAddRows As Integer
		Dim bIsPrintMode As Boolean
		Dim retval As Byte
		Dim cols As Integer
		Dim ay As String = ""
		Dim SchSeq As String = ""
		Dim StrSchTitle As String
		Dim ControlType2MsfgValue As String
		Dim var_rowval As String
		
		' Print mode is on only when the trimmed setting read from MsfgInter(0) equals "YES" in
		' any case; it decides whether "$%PRINT$%" rows are treated as schedules.
		If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "234BC_SW_PRINT", 0, False, "", False))) = "YES" Then bIsPrintMode = True
		
		Call assessee_info_to_db(frmmain.msfg1, False)
		
		MSFG_report.Cols = 13
		
		' Three helper columns (indexes 13 to 15) sit on top of the 13 report columns until
		' renumbering at the end. Column Cols - 3, that is 13, holds the source row number or the
		' "SCH_START" marker.
		MSFG_report.Cols = MSFG_report.Cols + 3
		
		MSFG_report.Clear()
		Msfg_reportmorcols.Clear()
		' Only the header row remains. tnr starts at 0, so the first AddItem lands on row 1, and
		' tnr always points at the last row written.
		MSFG_report.Rows = 1
		Msfg_reportmorcols.Rows = 1
		
		' cntrow counts schedules, while schrow is the running serial written into column 10 of
		' every report row.
		cntrow = 0
		schrow = 0
		' Rows before 20 are never read, and the last row is left out of this pass.
		For cntform = 20 To msfg1.Rows - 2 '6/23/06 'one blank row
			
			pos = 1
			cntsch = 1
			
			' The leading "\" puts every formula, the first included, after a separator; "A\B"
			' becomes "\A\B" and yields "A" and then "B".
			formulalist = "\" & Trim(msfg1.get_TextMatrix(cntform, 30))
			
			' Column 32 is rebuilt on every run from this row's formula results.
			msfg1.set_TextMatrix(cntform, 32, "")
			
			formulalen = Len(formulalist)
			jo1 = 1
			
			' The loop variable is moved by hand to the next separator. It runs past formulalen, and so
			' ends, once nextsep reaches formulalen + 1.
			For lucknow = pos To formulalen
				
				jo1 = InStr(jo1, formulalist, "\")
				nextsep = InStr(jo1 + 1, formulalist, "\")
				If nextsep = 0 Then nextsep = formulalen + 1
				
				strformula = Trim(Mid(formulalist, jo1 + 1, (nextsep - (jo1 + 1))))
				align = ""
				
				If strformula <> "" And strformula <> "-" Then
					
					' Formulas are evaluated against the current row through the shared frow.
					frow = cntform
					'read the content from the formula
					align = get_result_from_formula(msfg1, strformula)
					If Trim(align) = "-" Then align = ""
					' HIDE is written and skips the remaining formulas, and UNHIDE clears what
					' earlier formulas wrote. Any other result is appended after a "\", so results
					' "2" and "4" give "\2\4", which later blanks report columns 1 and 3.
					Select Case UCase(align)
						Case "HIDE"
							msfg1.set_TextMatrix(cntform, 32, "HIDE")
							Exit For
						Case "UNHIDE"
							msfg1.set_TextMatrix(cntform, 32, "")
						Case Else
							msfg1.set_TextMatrix(cntform, 32, msfg1.get_TextMatrix(cntform, 32) & "\" & align)
					End Select
					
				End If
				
				If nextsep = 0 Then Exit For
				pos = nextsep - 1
				lucknow = pos
				jo1 = lucknow + 1
				cntsch = cntsch + 1
			Next lucknow
			
			' check for the formula and the index in grid
			curr = ""
			retrival = False
			maxrw = 0
			fullshrcapwhenoheadfull = False
			schedule = False
			
			' maxrw is nonzero only when column 23 holds more than five characters; in that case
			' only the heading from column 1 is used below.
			If Len(Trim(msfg1.get_TextMatrix(cntform, 23))) > 5 Then
				maxrw = Val(Trim(msfg1.get_TextMatrix(cntform, 12)))
			End If
			
			whichrow = Trim(msfg1.get_TextMatrix(cntform, 11))
			
			' When column 11 is empty, "-" or "1", in_out_res decides whether the row is shown;
			' any other value defers to rowwithvalues.
			If (whichrow = "" Or whichrow = "-" Or whichrow = "1") And (in_out_res(msfg1, cntform) = True) Then
				retrival = True
			Else
				retrival = rowwithvalues(msfg1, cntform)
			End If
			
			' A row is hidden only when column 30 mentions HIDE and a formula actually returned
			' HIDE on this run.
			If InStr(1, UCase(msfg1.get_TextMatrix(cntform, 30)), "HIDE") > 0 AndAlso InStr(1, Trim(msfg1.get_TextMatrix(cntform, 32)), "HIDE") > 0 Then retrival = False
			
			' The old tag is removed before it is re-added so that repeated runs do not stack
			' "\SCHEDULE". A column 19 containing "H" marks a schedule row, which is kept out of
			' the report in this pass.
			msfg1.set_TextMatrix(cntform, 29, Replace(msfg1.get_TextMatrix(cntform, 29), "\SCHEDULE", ""))
			If InStr(1, UCase(msfg1.get_TextMatrix(cntform, 19)), "H") > 0 Then
				msfg1.set_TextMatrix(cntform, 29, Trim(msfg1.get_TextMatrix(cntform, 29)) & "\SCHEDULE")
				retrival = False
			End If
			
			If retrival = True Then
				
				' The typeface string in ay is chosen by the first three characters of column 10.
				' Codes given no value (H11, H21, H14, H41 or unlisted codes) keep whatever ay
				' held from an earlier row, or "" if none did.
				control = Trim(Mid(Trim(msfg1.get_TextMatrix(cntform, 10)), 1, 3))
				
				Select Case control
					Case "H11", "H21"
					Case "H17", "H22", "H23"
						ay = "B,,11,*"
					Case "H12", "H19"
						ay = "B,,10,"
					Case "H13"
						ay = ",,10,"
					Case "H14", "H41"
					Case "H15", "H16"
						ay = ",,9,"
					Case "H18", "H20"
						ay = "B,,11,*"
				End Select
				
				StrSchTitle = ""
				
				' read data  for columns from msfg
				If maxrw > 0 Then
					lef = Trim(msfg1.get_TextMatrix(cntform, 1))
					rig = ""
					two = ""
					one = ""
					strtitle = ""
				Else
					' A comma in column 25 means its formula returns five comma-separated column
					' numbers, one for each text slot. From 2023 "@L" is first replaced by "@" in
					' any case, and frow is saved in s_file and restored around the call.
					If InStr(1, msfg1.get_TextMatrix(cntform, 25), ",") > 0 Then
						
						s_file = CStr(frow)
						frow = cntform
						
						If ay_First_part >= 2023 Then
							StrSchTitle = Trim(get_result_from_formula(msfg1, Replace(Trim(msfg1.get_TextMatrix(cntform, 25)), "@L", "@", 1, -1, CompareMethod.Text)))  'for schedule
						Else
							StrSchTitle = Trim(get_result_from_formula(msfg1, Trim(msfg1.get_TextMatrix(cntform, 25))))  'for schedule
						End If
						
						frow = CShort(s_file)
						
						' Val reads only the leading digits, so a Mid length longer than needed
						' does no harm. For "6,7,8,9,10" the first read gives 6, Mid(…,3,3) =
						' "7,8" gives 7, and the last Mid(…,jj) gives "10".
						commapos = InStr(1, StrSchTitle, ",") : r = Val(Trim(Mid(StrSchTitle, 1, commapos - 1))) : lef = Trim(msfg1.get_TextMatrix(cntform, r)) 'for schedule title
						jj = commapos + 1 : commapos = InStr(jj, StrSchTitle, ",") : r = Val(Trim(Mid(StrSchTitle, jj, commapos - 1))) : rig = Trim(msfg1.get_TextMatrix(cntform, r)) 'for schedule header
						jj = commapos + 1 : commapos = InStr(jj, StrSchTitle, ",") : r = Val(Trim(Mid(StrSchTitle, jj, commapos - 1))) : two = Trim(msfg1.get_TextMatrix(cntform, r)) 'for schedule subtotal
						jj = commapos + 1 : commapos = InStr(jj, StrSchTitle, ",") : r = Val(Trim(Mid(StrSchTitle, jj, commapos - 1))) : one = Trim(msfg1.get_TextMatrix(cntform, r)) 'for schedule subtotal as value added
						jj = commapos + 1 : commapos = InStr(jj, StrSchTitle, ",") : r = Val(Trim(Mid(StrSchTitle, jj))) : strtitle = Trim(msfg1.get_TextMatrix(cntform, r)) 'for schedule Title
						
					Else
						'string for schedule head
						lef = Trim(msfg1.get_TextMatrix(cntform, 1)) 'read head from coloumn 1
						rig = Trim(msfg1.get_TextMatrix(cntform, 2))
						
						'string for schedule subtotal
						two = Trim(msfg1.get_TextMatrix(cntform, 3))
						'string for schedule subtotal as value added
						one = Trim(msfg1.get_TextMatrix(cntform, 4))
						'string for schedule Title
						strtitle = Trim(msfg1.get_TextMatrix(cntform, 5))
					End If
					
				End If
				
				'string for tot col4 schedule val to database
				whichrow = Trim(msfg1.get_TextMatrix(cntform, 26))
				
				' Column 26 drives the value list in curr. Without "*" in column 9 the list comes
				' from setunderline_for_report. With "*" the formula result is appended, giving
				' "0,<result>". An empty or "-" column 26 leaves just "0".
				If whichrow <> "-" And whichrow <> "" Then
					If (InStr(1, Trim(msfg1.get_TextMatrix(cntform, 9)), "*") = 0) Then
						If ay_First_part >= 2023 Then
							s_file = CStr(frow)
							frow = cntform
						End If
						curr = "0" & setunderline_for_report(msfg1, cntform, "")
						
						If ay_First_part >= 2023 Then
							frow = CShort(s_file)
						End If
					Else
						s_file = CStr(frow)
						frow = cntform
						If ay_First_part >= 2023 Then
							curr = "0" & curr & "," & Trim(get_result_from_formula(msfg1, Replace(whichrow, "@L", "@", 1, -1, CompareMethod.Text)))
						Else
							curr = "0" & curr & "," & Trim(get_result_from_formula(msfg1, whichrow))
						End If
						frow = CShort(s_file)
						
					End If
					
				Else
					curr = "0" & curr
				End If
				
				' When column 26 has "+" and two adjacent numeric slots are equal in absolute
				' value, the first slot of the pair is blanked. Its digit is also removed from
				' curr together with the comma before it: for "0,2,3" the "2" is at 3 and the next
				' comma at 4, giving "0" & ",3" = "0,3". Only the first matching pair is checked,
				' and the rig/two pair trims curr only before 2016.
				If (InStr(1, whichrow, "+") > 0) Then
					If IsNumeric(rig) And IsNumeric(two) Then
						If Math.Abs(val_clear_coma(rig)) = Math.Abs(val_clear_coma(two)) Then
							rig = ""
							If ay_First_part < 2016 AndAlso InStr(1, curr, "2") > 0 Then
								If (InStr(InStr(1, curr, "2"), curr, ",")) > 0 Then
									curr = Mid(curr, 1, InStr(1, curr, "2") - 2) & Mid(curr, InStr(InStr(1, curr, "2"), curr, ","))
								Else
									curr = Mid(curr, 1, InStr(1, curr, "2") - 2)
								End If
							End If
						End If
					ElseIf IsNumeric(two) And IsNumeric(one) Then
						If Math.Abs(val_clear_coma(two)) = Math.Abs(val_clear_coma(one)) Then
							two = ""
							If (InStr(1, curr, "3")) > 0 Then
								If (InStr(InStr(1, curr, "3"), curr, ",")) > 0 Then
									curr = Mid(curr, 1, InStr(1, curr, "3") - 2) & Mid(curr, InStr(InStr(1, curr, "3"), curr, ","))
								Else
									curr = Mid(curr, 1, InStr(1, curr, "3") - 2)
								End If
							End If
						End If
					ElseIf IsNumeric(one) And IsNumeric(strtitle) Then
						If Math.Abs(val_clear_coma(one)) = Math.Abs(val_clear_coma(strtitle)) Then
							one = ""
							If (InStr(1, curr, "4")) > 0 Then
								If (InStr(InStr(1, curr, "4"), curr, ",")) > 0 Then
									curr = Mid(curr, 1, InStr(1, curr, "4") - 2) & Mid(curr, InStr(InStr(1, curr, "4"), curr, ","))
								Else
									curr = Mid(curr, 1, InStr(1, curr, "4") - 2)
								End If
							End If
						End If
					End If
					
				End If
				
				'put data in report extractor grid
				
				tovalue = lef ' heading
				' After the call, StrLFIELD is read as a comma list of checkbox columns. Each slot
				' whose source column, from StrSchTitle or the default "1,2,3,4,5", appears in
				' that list becomes "Yes" when the stored checkbox is "Y" and "No" otherwise.
				' Wrapping both sides in commas keeps "1" from matching "11".
				If ThisColHasControl(Trim(msfg1.get_TextMatrix(cntform, 10)), "C", 0, StrLFIELD, True) Then
					If InStr(1, StrSchTitle, ",") = 0 Then StrSchTitle = "1,2,3,4,5"
					darr = Split(StrSchTitle, ",")
					If StrSchTitle = "" Then intAddRows = -1 Else intAddRows = UBound(darr)
					
					If InStr(1, "," & StrLFIELD & ",", "," & darr(0) & ",") > 0 Then
						lef = IIf(GetOrPutStr(msfg1, "CHECKBOX," & darr(0) & "," & CStr(cntform), False, False) = "Y", "Yes", "No")
						tovalue = lef
					End If
					If InStr(1, "," & StrLFIELD & ",", "," & darr(1) & ",") > 0 Then
						rig = IIf(GetOrPutStr(msfg1, "CHECKBOX," & darr(1) & "," & CStr(cntform), False, False) = "Y", "Yes", "No")
					End If
					If InStr(1, "," & StrLFIELD & ",", "," & darr(2) & ",") > 0 Then
						two = IIf(GetOrPutStr(msfg1, "CHECKBOX," & darr(2) & "," & CStr(cntform), False, False) = "Y", "Yes", "No")
					End If
					If InStr(1, "," & StrLFIELD & ",", "," & darr(3) & ",") > 0 Then
						one = IIf(GetOrPutStr(msfg1, "CHECKBOX," & darr(3) & "," & CStr(cntform), False, False) = "Y", "Yes", "No")
					End If
					If InStr(1, "," & StrLFIELD & ",", "," & darr(4) & ",") > 0 Then
						strtitle = IIf(GetOrPutStr(msfg1, "CHECKBOX," & darr(4) & "," & CStr(cntform), False, False) = "Y", "Yes", "No")
					End If
				End If
				
				' Column 28 holds the cell-value formula, and its text is cut at the first "ß" and
				' then at the first "%%".
				whichrow = Trim(msfg1.get_TextMatrix(cntform, 28))
				ControlType2MsfgValue = CStr(InStr(whichrow, "ß"))
				If CDbl(ControlType2MsfgValue) > 0 Then
					
					whichrow = Mid(whichrow, 1, CShort(ControlType2MsfgValue) - 1)
					
				End If
				ControlType2MsfgValue = CStr(InStr(whichrow, "%%"))
				If CDbl(ControlType2MsfgValue) > 0 Then
					
					whichrow = Mid(whichrow, 1, CShort(ControlType2MsfgValue) - 1)
					
				End If
				If whichrow <> "" And whichrow <> "-" Then
					
					' From 2019 a "\" list is split into parts. The first part fills the heading,
					' and each later part "k%formula" fills slot k (2 rig, 3 two, 4 one, 5
					' strtitle); "F1\3%F2" sets tovalue from F1 and two from F2. Other k values
					' are ignored, and each result is capped at 255 characters.
					If ay_First_part >= 2019 And InStr(1, whichrow, "\") > 0 Then
						arr = Split(whichrow, "\")
						If whichrow = "" Then
							lp = -1
						Else
							lp = UBound(arr)
						End If
						For lucknow = LBound(arr) To lp
							If lucknow = 0 Then
								whichrow = arr(lucknow)
								k = 1
							Else
								k = CByte(Mid(arr(lucknow), 1, InStr(1, arr(lucknow), "%") - 1))
								whichrow = Mid(arr(lucknow), InStr(1, arr(lucknow), "%") + 1)
							End If
							
							s_file = CStr(frow)
							frow = cntform
							If k = 1 Then
								tovalue = Trim(get_result_from_formula(msfg1, whichrow)) ' 'cell value
								If Len(tovalue) > 255 Then tovalue = Mid(tovalue, 1, 255)
							ElseIf k = 2 Then
								rig = Trim(get_result_from_formula(msfg1, whichrow)) '  'rig
								If Len(rig) > 255 Then rig = Mid(rig, 1, 255)
							ElseIf k = 3 Then
								two = Trim(get_result_from_formula(msfg1, whichrow)) '  'two
								If Len(two) > 255 Then two = Mid(two, 1, 255)
							ElseIf k = 4 Then
								one = Trim(get_result_from_formula(msfg1, whichrow)) '  'one
								If Len(one) > 255 Then one = Mid(one, 1, 255)
							ElseIf k = 5 Then
								strtitle = Trim(get_result_from_formula(msfg1, whichrow)) '  'strtitle
								If Len(strtitle) > 255 Then strtitle = Mid(strtitle, 1, 255)
							End If
							frow = CShort(s_file)
						Next lucknow
					Else
						
						s_file = CStr(frow)
						frow = cntform
						tovalue = Trim(get_result_from_formula(msfg1, whichrow)) ' 'cell value
						If Len(tovalue) > 255 Then tovalue = Mid(tovalue, 1, 255)
						frow = CShort(s_file)
						
					End If
					
				End If
				
				' Column 17 "+n" links the row to sub-window MSFGsw(n). A column 29 result
				' containing "FULL" marks the row full. Otherwise the result "HEAD\…" counts the
				' contiguous rows of that grid, from the first match, whose column 14 equals HEAD
				' and whose column 1 is non-empty. The row is full when that count is at most the
				' number after "\" in column 29: a limit of 3 with 2 rows gives full.
				whichrow = Trim(msfg1.get_TextMatrix(cntform, 29))
				ControlType2MsfgValue = msfg1.get_TextMatrix(cntform, 17)
				If InStr(1, ControlType2MsfgValue, "+") > 0 And whichrow <> "" And whichrow <> "-" Then
					
					s_file = CStr(frow)
					frow = cntform
					
					var_rowval = Trim(get_result_from_formula(msfg1, UCase(whichrow)))
					
					frow = CShort(s_file)
					
					If var_rowval <> "-" And var_rowval <> "" Then
						If InStr(1, var_rowval, "FULL") > 0 Then
							ind = Val(Mid(Trim(ControlType2MsfgValue), InStr(1, ControlType2MsfgValue, "+") + 1))
							fullshrcapwhenoheadfull = True
						Else
							ind = Val(Mid(Trim(ControlType2MsfgValue), InStr(1, ControlType2MsfgValue, "+") + 1))
							StrSchHead = Trim(Mid(var_rowval, 1, InStr(1, var_rowval, "\") - 1))
							curschn = 0
							
							For kkk = 0 To frmmain.MSFGsw(ind).Rows - 1
								If Trim(frmmain.MSFGsw(ind).get_TextMatrix(kkk, 14)) = StrSchHead Then
									Exit For
								End If
							Next kkk
							
							For kkk = kkk To frmmain.MSFGsw(ind).Rows - 1
								If Trim(frmmain.MSFGsw(ind).get_TextMatrix(kkk, 14)) <> StrSchHead Or Trim(frmmain.MSFGsw(ind).get_TextMatrix(kkk, 1)) = "" Then
									Exit For
								End If
								curschn = curschn + 1
							Next kkk
							
							If curschn <= Val(Trim(Mid(whichrow, InStr(1, whichrow, "\") + 1))) Then
								fullshrcapwhenoheadfull = True
								tovalue = lef
							End If
							
						End If
						
					End If
					
				End If
				
				'if control type is combo than replace colon at last in the case of K54,K55,K56 which was added for paper sheet(screen defination)
				'if combo is for Yes No and ideally it should be : but in some screen definations : came by mistake so that removed to print correctly
				If InStr(1, tovalue, ":") > 0 AndAlso InStr(1, Trim(tovalue), ":") = Len(Trim(tovalue)) Then
					tovalue = Mid$(Trim(tovalue), 1, InStr(1, Trim(tovalue), ":") - 1)
				End If
				
				' And binds tighter than Or, so the test passes for sub-window rows without
				' "$%PRINT$%" (or any sub-window row before 2015), or for "$%PRINT$%" rows in
				' print mode, but never for full rows. The source column is the number after the
				' last comma in column 11, and only a non-empty value counts a schedule and tags
				' column 29 for the second pass.
				If fullshrcapwhenoheadfull = False And (InStr(1, ControlType2MsfgValue, "+") > 0 And (ay_First_part < 2015 Or InStr(1, msfg1.get_TextMatrix(cntform, 27), "$%PRINT$%", vbTextCompare) = 0) Or InStr(1, msfg1.get_TextMatrix(cntform, 27), "$%PRINT$%", vbTextCompare) > 0 And bIsPrintMode = True) Then
					cols = Val(Trim(Mid(Trim(msfg1.get_TextMatrix(cntform, 11)), InStrRev(Trim(msfg1.get_TextMatrix(cntform, 11)), ",") + 1)))
					
					'if any subg value is to be printed on form then get schedules printed on form and find respective subg on that col.
					If cols > 0 And Trim(msfg1.get_TextMatrix(cntform, cols)) <> "" Then
						cntrow = cntrow + 1
						If InStr(1, UCase(msfg1.get_TextMatrix(cntform, 19)), "H") = 0 Then SchSeq = CStr(cntrow)
						schedule = True
						msfg1.set_TextMatrix(cntform, 29, whichrow & "\SCHEDULE")
					End If
					
				End If
				
				' Full rows get no ordinary report row; their content comes from
				' subwindowtodatabase below.
				If fullshrcapwhenoheadfull = False Then
					' A "±D±" in column 20 passes all five slots through
					' RemoveSpecifiedRightMostChar with "*^".
					If InStr(1, msfg1.get_TextMatrix(cntform, 20), "±D±") > 0 Then
						tovalue = RemoveSpecifiedRightMostChar(tovalue, "*^")
						rig = RemoveSpecifiedRightMostChar(rig, "*^")
						two = RemoveSpecifiedRightMostChar(two, "*^")
						one = RemoveSpecifiedRightMostChar(one, "*^")
						strtitle = RemoveSpecifiedRightMostChar(strtitle, "*^")
					End If
					schrow = schrow + 1
					MSFG_report.AddItem("")
					tnr = tnr + 1
					MSFG_report.set_TextMatrix(tnr, 10, CStr(schrow))
					MSFG_report.set_TextMatrix(tnr, 0, tovalue)
					MSFG_report.set_TextMatrix(tnr, 1, rig)
					MSFG_report.set_TextMatrix(tnr, 2, two)
					MSFG_report.set_TextMatrix(tnr, 3, one)
					MSFG_report.set_TextMatrix(tnr, 4, strtitle)
					' The source row goes into the helper column only for rows tagged as schedules
					' on this run without an "H" in column 19. SchSeq is written to column 12 and
					' then cleared, so only the row that set it carries the number.
					If msfg1.get_TextMatrix(cntform, 29) = whichrow & "\SCHEDULE" And InStr(1, UCase(msfg1.get_TextMatrix(cntform, 19)), "H") = 0 Then MSFG_report.set_TextMatrix(tnr, (MSFG_report.Cols - 3), CStr(cntform))
					If InStr(1, UCase(msfg1.get_TextMatrix(cntform, 19)), "H") = 0 Then
						MSFG_report.set_TextMatrix(tnr, 12, SchSeq)
						SchSeq = ""
					End If
					
					whichrow = msfg1.get_TextMatrix(cntform, 32)
					' The digits collected in column 32 blank report slots: "2" blanks column 1,
					' up to "5" blanking column 4.
					If InStr(1, whichrow, "2") > 0 Then MSFG_report.set_TextMatrix(tnr, 1, "")
					If InStr(1, whichrow, "3") > 0 Then MSFG_report.set_TextMatrix(tnr, 2, "")
					If InStr(1, whichrow, "4") > 0 Then MSFG_report.set_TextMatrix(tnr, 3, "")
					If InStr(1, whichrow, "5") > 0 Then MSFG_report.set_TextMatrix(tnr, 4, "")
					
					MSFG_report.set_TextMatrix(tnr, 6, curr) 'value
					
					MSFG_report.set_TextMatrix(tnr, 5, Trim(msfg1.get_TextMatrix(cntform, 19))) 'control
					MSFG_report.set_TextMatrix(tnr, 7, ay) 'typface
					If InStr(1, msfg1.get_TextMatrix(cntform, 27), "$%") > 0 Then
						MSFG_report.set_TextMatrix(tnr, 8, Trim(Mid(msfg1.get_TextMatrix(cntform, 27), 1, InStr(1, msfg1.get_TextMatrix(cntform, 27), "$%") - 1))) 'spl format string
					Else
						MSFG_report.set_TextMatrix(tnr, 8, Trim(msfg1.get_TextMatrix(cntform, 27)))
					End If ' 'spl format string
					MSFG_report.set_TextMatrix(tnr, 9, Trim(msfg1.get_TextMatrix(cntform, 10)))
					
					' These replacements are chained: H20 becomes H18, which the next check turns
					' into H13; H17 becomes H11.
					If InStr(1, MSFG_report.get_TextMatrix(tnr, 9), "H20", vbTextCompare) <> 0 Then
						MSFG_report.set_TextMatrix(tnr, 9, Replace(MSFG_report.get_TextMatrix(tnr, 9), "H20", "H18", 1, -1, vbTextCompare)) 'control tye
					End If
					
					If InStr(1, MSFG_report.get_TextMatrix(tnr, 9), "H18", vbTextCompare) <> 0 Then
						MSFG_report.set_TextMatrix(tnr, 9, Replace(MSFG_report.get_TextMatrix(tnr, 9), "H18", "H13", 1, -1, vbTextCompare)) 'control tye
					End If
					
					If InStr(1, MSFG_report.get_TextMatrix(tnr, 9), "H17", vbTextCompare) <> 0 Then
						MSFG_report.set_TextMatrix(tnr, 9, Replace(MSFG_report.get_TextMatrix(tnr, 9), "H17", "H11", 1, -1, vbTextCompare)) 'control tye
					End If
					
					' Column 11 takes only the first character of column 8.
					MSFG_report.set_TextMatrix(tnr, 11, Trim(Mid(Trim(msfg1.get_TextMatrix(cntform, 8)), 1, 1))) 'row no
				End If
			End If
			
			'Retrieval of History/schedule for the full option of schedules, schedule grids will be selected and retrieval done.
			If fullshrcapwhenoheadfull = True Then
				
				' The whole sub-window is appended under the next schedule number, cntrow + 1,
				' with -1 passed as the row index.
				Call subwindowtodatabase(frmmain.MSFGsw(ind), frmmain.MSFGsw(ind).get_TextMatrix(0, 1), schrow, cntrow + 1, tnr, cntsch1, MSFG_report, Msfg_reportmorcols, msfg1.get_TextMatrix(cntform, 17), 0, -1)
				
			End If
			
			' A blank H12 spacer row is inserted after a shown row when three conditions hold: the
			' first character of its column 8 is below statichead, the next two rows share their
			' first character, and that character differs from this row's. The Rows - 2 guard
			' keeps cntform + 2 inside the grid.
			If Val(Mid(Trim(msfg1.get_TextMatrix(cntform, 8)), 1, 1)) < Val(statichead.Value) Then
				If cntform < msfg1.Rows - 2 Then
					If Left(Trim(msfg1.get_TextMatrix(cntform + 1, 8)), 1) = Left(Trim(msfg1.get_TextMatrix(cntform + 2, 8)), 1) Then
						If retrival And Mid(Trim(msfg1.get_TextMatrix(cntform, 8)), 1, 1) <> Mid(Trim(msfg1.get_TextMatrix(cntform + 1, 8)), 1, 1) Then
							schrow = schrow + 1
							MSFG_report.AddItem("")
							tnr = tnr + 1
							MSFG_report.set_TextMatrix(tnr, 10, CStr(schrow))
							MSFG_report.set_TextMatrix(tnr, 6, "0") 'curr
							MSFG_report.set_TextMatrix(tnr, 7, ",,,") 'ay
							MSFG_report.set_TextMatrix(tnr, 9, "H12")
							MSFG_report.set_TextMatrix(tnr, 8, "-")
						End If
					End If
				End If
			End If
		Next cntform
		
		
		' cntrow restarts so the second pass numbers schedules from 1.
		cntrow = 0 'remove this if seq.no gap is expected to be fulfilled from the msfg1 grid
		
		' This pass includes the last row, but only rows with text in any of columns 2 to 5.
		For index = 20 To msfg1.Rows - 1
			
			If Trim(msfg1.get_TextMatrix(index, 2)) <> "" Or Trim(msfg1.get_TextMatrix(index, 3)) <> "" Or Trim(msfg1.get_TextMatrix(index, 4)) <> "" Or Trim(msfg1.get_TextMatrix(index, 5)) <> "" Then
				
				whichrow = msfg1.get_TextMatrix(index, 29)
				ControlType2MsfgValue = msfg1.get_TextMatrix(index, 17)
				retval = 0
				' With retval 1 the existing MSFGsw grid is used. With retval 2 a new MsfgInter
				' element is loaded and filled by LoadSubtableTogrid; it is unloaded after use, or
				' in the error handler.
				If (InStr(1, ControlType2MsfgValue, "+") > 0) And (InStr(1, UCase(whichrow), "SCHEDULE") > 0) Then
					
					retval = 1
					ind = Val(Mid(Trim(ControlType2MsfgValue), InStr(1, ControlType2MsfgValue, "+") + 1))
					grid = frmmain.MSFGsw(ind)
					
				Else
					'Coding for putting data of schedules directly in report grid.
					If (InStr(1, msfg1.get_TextMatrix(index, 27), "$%PRINT$%", vbTextCompare) > 0) And (InStr(1, UCase(msfg1.get_TextMatrix(index, 29)), "SCHEDULE") > 0) And bIsPrintMode = True Then
						
						newindex = frmmain.MsfgInter.UBound + 1
						frmmain.MsfgInter.Load(CShort(newindex))
						retval = 2
						frmmain.MsfgInter(newindex).Name = getArrayGridname(frmmain.MsfgInter(newindex).Name, newindex)
						Call LoadSubtableTogrid(frmmain.MsfgInter(newindex), ControlType2MsfgValue)
						
						grid = frmmain.MsfgInter(newindex)
						
					End If
					
				End If
				
				If retval <> 0 Then
					
					' Text after the last "\" (the SCHEDULE tag) is dropped, so the tag does not
					' survive this run.
					msfg1.set_TextMatrix(index, 29, Trim(Mid(whichrow, 1, InStrRev(whichrow, "\") - 1)))
					cntrow = cntrow + 1
					
					hold = Val(Trim(Mid(Trim(grid.get_TextMatrix(0, 31)), 1, InStr(1, Trim(grid.get_TextMatrix(0, 31)), "\") - 1)))
					jo = 0
					' jo is the column count from row 1, column 31, and is passed on to
					' subwindowtodatabase. Row 0, column 7 can override ijo, which is used only
					' for the header test below.
					hold = count_cols(grid.get_TextMatrix(1, 31))
					jo = hold
					ijo = hold
					
					If Trim(grid.get_TextMatrix(0, 7)) <> "" Then ijo = Val(Trim(grid.get_TextMatrix(0, 7)))
					
					' Narrow schedules of four or fewer columns get a spacer row first. Rows
					' without "H" in column 19 also get a "Schedule n" title row with code H21,
					' numbered by cntrow.
					If ijo <= 4 Then
						schrow = schrow + 1
						MSFG_report.AddItem("")
						tnr = tnr + 1
						MSFG_report.set_TextMatrix(tnr, 10, CStr(schrow))
						MSFG_report.set_TextMatrix(tnr, 6, "0") 'curr
						MSFG_report.set_TextMatrix(tnr, 7, ",,,") 'ay
						MSFG_report.set_TextMatrix(tnr, 9, "H12")
						MSFG_report.set_TextMatrix(tnr, 8, "-")
						
						If InStr(1, UCase(msfg1.get_TextMatrix(index, 19)), "H") = 0 Then
							schrow = schrow + 1
							MSFG_report.AddItem("")
							tnr = tnr + 1
							MSFG_report.set_TextMatrix(tnr, 10, CStr(schrow))
							MSFG_report.set_TextMatrix(tnr, 0, "Schedule " & CStr(cntrow))
							MSFG_report.set_TextMatrix(tnr, 6, "0") 'curr
							MSFG_report.set_TextMatrix(tnr, 7, "B,,9,") 'ay
							MSFG_report.set_TextMatrix(tnr, 9, "H21")
							MSFG_report.set_TextMatrix(tnr, 8, "-")
							Call FillSchTypeSchRowNum("V", tnr, index, MSFG_report)
						End If
						
					End If
					
					Call subwindowtodatabase(grid, grid.get_TextMatrix(0, 1), schrow, cntrow, tnr, cntsch1, MSFG_report, Msfg_reportmorcols, msfg1.get_TextMatrix(index, 17), jo, index)
					
					' The first schedule's last written row is flagged "SCH_START" in the helper
					' column.
					If cntrow = 1 Then MSFG_report.set_TextMatrix(tnr, (MSFG_report.Cols - 3), "SCH_START")
					
					If retval = 2 Then
						frmmain.MsfgInter.Unload(CShort(newindex))
						retval = 0
					End If
					
				End If
				
			End If
		Next index
		
		' Renumbering uses the sequence numbers in column 12; the helper columns are dropped
		' afterwards and so never reach the database.
		Call RenumberCompSchedules(MSFG_report, Msfg_reportmorcols, 12)
		MSFG_report.Cols = MSFG_report.Cols - 3
		
		
		' The full extra-column grid is backed up to a temporary grid, and only rows whose column
		' 13 is "True" are kept. The backward loop keeps row indexes valid during removal. The
		' grid is exported only if a data row remains, then restored in full so the database write
		' still sees every row.
		If bForPrintMoreCol = 1 Then 'this condition was applied as this extra facility will be for B form only . whenever this facility will be made for other forms also or this facility for other forms will become compulsory then this if condition can be removed.
			'start
			hold1 = frmmain.MsfgInter.UBound + 1
			frmmain.MsfgInter.Load(CShort(hold1))
			frmmain.MsfgInter(hold1).Name = getArrayGridname(frmmain.MsfgInter(hold1).Name, hold1)
			frmmain.MsfgInter(hold1).Rows = 0
			frmmain.MsfgInter(hold1).Cols = 0
			GridToGrid(Msfg_reportmorcols, frmmain.MsfgInter(hold1), 0, False)
			For lucknow = Msfg_reportmorcols.Rows - 1 To 1 Step -1
				If Msfg_reportmorcols.get_TextMatrix(lucknow, 13) <> "True" Then
					Msfg_reportmorcols.RemoveItem(lucknow)
				End If
			Next
			
			If Msfg_reportmorcols.Rows > 1 Then
				reportinexcel(Nothing, Nothing, bForPrintMoreCol)
			End If
			
			GridToGrid(frmmain.MsfgInter(hold1), Msfg_reportmorcols, 0, False)
			frmmain.MsfgInter.Unload(CShort(hold1))
			'end
		End If
		
		' The database write is skipped only when the caller passes True.
		If DoNotWriteToDB = False Then
			report_grid_to_db(MSFG_report, Msfg_reportmorcols, 0)
		End If
		
		' A printflag of 3 is left as it is; any other value becomes 1.
		If printflag <> 3 Then printflag = 1
		Erase darr
		Exit Sub
' The temporary MsfgInter element from the second pass is unloaded here if the error struck while
' it was loaded.
L8:
		Call msglog(Err.Description & " gridtodatabase ", False, True)
		If retval = 2 Then frmmain.MsfgInter.Unload(CShort(newindex))
		printflag = 2
		
	End Sub
End Module
