' Re-runs grid formulas after a version-conversion record changes a row, and queues work for
' sub-window grids. Each call reads one record from rsvmc: a row key, a window name that may carry
' a second name after "#", and optional value, column and new-window fields. For the MAIN window
' with the new-window fields judged empty by are_empty, the form of the row key decides the path.
' No "E" or "*" means one indexed row, "E" means a family of index rows and "*" means a category
' row, each recalculated through processformula on frmmain.msfg1. Otherwise main-grid rows whose
' column 17 links to a sub-window grid are handed to VC_SW_ProcessFormulaAddtoArray or appended to
' wtx_processs_pending. Any path that starts a recalculation or queues work sets
' VersionCon_FileSave to 1, and all state is shared through the ByRef arguments and the frmmain
' grids.
Partial Module modFunction
	
	''' <summary>
	''' pending_process, wtx_processs_pending and VersionCon_FileSave are outputs written in place
	''' for the caller; proID is only passed on to the queueing helper.
	''' </summary>
	Private Sub Versionconversion_ProcessFormula(ByRef rsvmc As ADODB.Recordset, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef proID As Integer, ByRef pending_process() As String, ByRef wtx_processs_pending As String, ByRef VersionCon_FileSave As Byte)
		On Error GoTo ErrHandler
		
		Dim ty_exp As String
		Dim tempar() As String
		Dim rowval, vcrowwindow, ty_Value, vcwindowname, newwindowname, oldwindowname As String
		Dim oldrow, catindex, newcolumn, VC_row_cat, TryCount As Integer
		Dim VC_Pred, VC_Found, OverHead_Applicable As Boolean
		Dim A, mainrow, oldcolumn, I, A_1, TrySeq, rowvc As Integer
		Dim Temp_part_1, Temp_part_2, Temp_part_3 As String
		Dim vc_row_Waitforupdate As String
		Dim repaint_store, repaint_loop As Boolean
		Dim bkup_fileColumn As String
		
		' Saved at entry so the error handler can put the grid's Redraw back if an error leaves it
		' switched off mid-loop.
		repaint_store = frmmain.msfg1.[Redraw]
		' Without a row key and window name there is nothing to match, so the record is skipped.
		If are_empty(rsvmc, "\row\windowname\", 0, 0, False) Then Exit Sub
		vc_row_Waitforupdate = rsvmc("row").Value
		vcwindowname = rsvmc("windowname").Value
		newwindowname = ""
		' A name such as "A#B" is split so vcwindowname becomes "A" and newwindowname becomes "B";
		' without "#", newwindowname stays empty.
		If InStr(1, vcwindowname, "#") > 0 Then
			newwindowname = Mid(vcwindowname, InStr(1, vcwindowname, "#") + 1)
			vcwindowname = Mid(vcwindowname, 1, InStr(1, vcwindowname, "#") - 1)
		End If
		' This outer If pairs with the ElseIf near the end, so a MAIN record whose new-window
		' fields fail this test does nothing.
		If are_empty(rsvmc, "\newwindow\newrow\newcol\", 1, 0, False) Then
			If Not IsDBNull(rsvmc("value").Value) Then
				rowval = rsvmc("value").Value
			Else
				rowval = ""
			End If
			If Not IsDBNull(rsvmc("column").Value) Then
				bkup_fileColumn = rsvmc("column").Value
			Else
				bkup_fileColumn = ""
			End If
			If UCase(Trim(vcwindowname)) = "MAIN" Then
				' The four branches below test the row key for "E" and "*" together, so exactly
				' one of them runs for any key.
				If InStr(1, UCase(Trim(vc_row_Waitforupdate)), "E") = 0 And InStr(1, Trim(vc_row_Waitforupdate), "*") = 0 Then
					' With no value and no column the row is recalculated only if it exists, has
					' an index head and PFAfterVC is not "NO" in any letter case; a null PFAfterVC
					' counts as allowed.
					If Trim(bkup_fileColumn) = "" And Trim(rowval) = "" Then
						rowvc = searchforindex(msfg1, vc_row_Waitforupdate, VC_row_cat, 1, False, 0, "")
						If rowvc > 0 And GivenIndexHeadexist(vc_row_Waitforupdate) Then
							If Not IsDBNull(rsvmc("PFAfterVC").Value) Then
								ty_Value = rsvmc("PFAfterVC").Value
							Else
								ty_Value = ""
							End If
							If UCase(Trim(ty_Value)) <> "NO" Then
								VersionCon_FileSave = 1
								Processformula_calledproc = "Versionconversion_ProcessFormula1"
								processformula(msfg1, rowvc, False, False, False, False, False, False, "", 0)
								Processformula_calledproc = ""
							End If
						End If
					Else
						' "#D" with no column leaves the row alone.
						If UCase(Trim(rowval)) = "#D" And bkup_fileColumn = "" Then
							Exit Sub
						End If
						rowvc = searchforindex(frmmain.msfg1, vc_row_Waitforupdate, VC_row_cat, 1, False, 0, "")
						If rowvc <> 0 Then
							VersionCon_FileSave = 1
							Processformula_calledproc = "Versionconversion_ProcessFormula2"
							' The save flag is already set even when this test skips the
							' recalculation for rows below 20 or for column 12.
							If rowvc >= 20 And Val(bkup_fileColumn) <> 12 Then
								processformula(frmmain.msfg1, rowvc, False, False, False, False, False, False, "", 0)
							End If
							Processformula_calledproc = ""
						End If
					End If
				ElseIf InStr(1, UCase(Trim(vc_row_Waitforupdate)), "E") > 0 And InStr(1, Trim(vc_row_Waitforupdate), "*") = 0 Then
					' For a key like "5.1.2E3", Temp_part_1 is "5.1.2", oldcolumn is 3 and A is
					' the grid position for group 5.
					Temp_part_1 = Mid(vc_row_Waitforupdate, 1, InStr(1, UCase(Trim(vc_row_Waitforupdate)), "E") - 1)
					oldcolumn = CShort(Mid(vc_row_Waitforupdate, InStr(1, UCase(Trim(vc_row_Waitforupdate)), "E") + 1))
					A = arrindexposition(CInt(Mid(Temp_part_1, 1, InStr(1, Temp_part_1, ".") - 1)))
					
					If A <> -1 Then
						With frmmain.msfg1
							Processformula_calledproc = "Versionconversion_ProcessFormula3"
							'Added to optimize opening process time
							If ay_First_part < 2022 Then
							Else
								' Redraw is switched off during the row loop only when
								' ay_First_part is 2022 or more, and the earlier state is put back
								' afterwards.
								repaint_loop = frmmain.msfg1.[Redraw]
								frmmain.msfg1.[Redraw] = False
							End If
							' Rows are scanned from A only while the number before the first "."
							' in column 8 equals the key's group number; the first row outside the
							' group ends the loop.
							For VC_row_cat = A To .Rows - 1
								If Mid(.TextMatrix(VC_row_cat, 8), 1, InStr(1, .TextMatrix(VC_row_cat, 8), ".") - 1) = Mid(Temp_part_1, 1, InStr(1, Temp_part_1, ".") - 1) Then
									If Trim(.TextMatrix(VC_row_cat, 19)) <> "" And Trim(.TextMatrix(VC_row_cat, 19)) <> "-" Then
										' Two characters at positions oldcolumn and oldcolumn+1
										' are ignored in the comparison. With "5.1.2" and
										' oldcolumn 3, prefix "5." and suffix "2" are compared, so
										' "5.7.2" matches and "6.1.2" does not.
										Temp_part_2 = Mid(.TextMatrix(VC_row_cat, 8), 1, oldcolumn - 1)
										Temp_part_3 = Mid(.TextMatrix(VC_row_cat, 8), oldcolumn + 2)
										If Mid(Temp_part_1, 1, oldcolumn - 1) = Temp_part_2 And Mid(Temp_part_1, oldcolumn + 2) = Temp_part_3 Then
											VersionCon_FileSave = 1
											processformula(frmmain.msfg1, VC_row_cat, False, False, False, False, False, False, "", 0)
										End If
									End If
								Else
									Exit For
								End If
							Next
							'Added to optimize opening process time
							If ay_First_part < 2022 Then
							Else
								frmmain.msfg1.[Redraw] = repaint_loop
							End If
							Processformula_calledproc = ""
						End With
					End If
				ElseIf InStr(1, UCase(Trim(vc_row_Waitforupdate)), "E") = 0 And InStr(1, Trim(vc_row_Waitforupdate), "*") > 0 Then
					If UCase(Trim(rowval)) = "#D" Then
						Exit Sub
					End If
					' The category row is searched from position 0; 0 means not found and nothing
					' is recalculated.
					VC_row_cat = searchforcategory(frmmain.msfg1, vc_row_Waitforupdate, 0, 1, "")
					If VC_row_cat <> 0 Then
						VersionCon_FileSave = 1
						
						Processformula_calledproc = "Versionconversion_ProcessFormula4"
						processformula(frmmain.msfg1, VC_row_cat, False, False, False, False, False, False, "", 0)
						Processformula_calledproc = ""
					End If
				ElseIf InStr(1, UCase(Trim(vc_row_Waitforupdate)), "E") > 0 And InStr(1, Trim(vc_row_Waitforupdate), "*") > 0 Then
					' Same family match as the "E" branch, but column 14 is compared instead of
					' column 8 and column 19 is not checked.
					Temp_part_1 = Mid(vc_row_Waitforupdate, 1, InStr(1, UCase(Trim(vc_row_Waitforupdate)), "E") - 1)
					oldcolumn = CShort(Mid(vc_row_Waitforupdate, InStr(1, UCase(Trim(vc_row_Waitforupdate)), "E") + 1))
					A = arrindexposition(CInt(Mid(Temp_part_1, 1, InStr(1, Temp_part_1, ".") - 1)))
					
					If A <> -1 Then
						With frmmain.msfg1
							Processformula_calledproc = "Versionconversion_ProcessFormula5"
							'Added to optimize opening process time
							If ay_First_part < 2022 Then
							Else
								repaint_loop = frmmain.msfg1.[Redraw]
								frmmain.msfg1.[Redraw] = False
							End If
							For VC_row_cat = A To .Rows - 1
								If Mid(.TextMatrix(VC_row_cat, 8), 1, InStr(1, .TextMatrix(VC_row_cat, 8), ".") - 1) = Mid(Temp_part_1, 1, InStr(1, Temp_part_1, ".") - 1) Then
									Temp_part_2 = Mid(.TextMatrix(VC_row_cat, 14), 1, oldcolumn - 1)
									Temp_part_3 = Mid(.TextMatrix(VC_row_cat, 14), oldcolumn + 2)
									If Mid(Temp_part_1, 1, oldcolumn - 1) = Temp_part_2 And Mid(Temp_part_1, oldcolumn + 2) = Temp_part_3 Then
										VersionCon_FileSave = 1
										processformula(frmmain.msfg1, VC_row_cat, False, False, False, False, False, False, "", 0)
									End If
								Else
									Exit For
								End If
							Next
							'Added to optimize opening process time
							If ay_First_part < 2022 Then
							Else
								frmmain.msfg1.[Redraw] = repaint_loop
							End If
							Processformula_calledproc = ""
						End With
					End If
				End If
			Else
				'' Sales Rates
				For rowvc = 20 To frmmain.msfg1.Rows - 1
					oldrow = 0
					' Column 17 holds "window+index"; the index names the MSFGsw sub-grid to use
					' when the window part matches the record's window.
					If InStr(1, frmmain.msfg1.TextMatrix(rowvc, 17), "+") > 0 Then
						oldwindowname = Mid(frmmain.msfg1.TextMatrix(rowvc, 17), 1, InStr(1, frmmain.msfg1.TextMatrix(rowvc, 17), "+") - 1)
						If UCase(Trim(vcwindowname)) = UCase(Trim(oldwindowname)) Then
							oldrow = CShort(Mid(frmmain.msfg1.TextMatrix(rowvc, 17), InStr(1, frmmain.msfg1.TextMatrix(rowvc, 17), "+") + 1))
							mainrow = rowvc
							' A_1 keeps the group number of the matched row so the scan can stop
							' at the end of that group.
							A_1 = CInt(Val(Mid(frmmain.msfg1.TextMatrix(rowvc, 8), 1, InStr(1, frmmain.msfg1.TextMatrix(rowvc, 8), ".") - 1)))
							newcolumn = CShort(Mid(frmmain.msfg1.TextMatrix(rowvc, 11), InStrRev(frmmain.msfg1.TextMatrix(rowvc, 11), ",") + 1))
						End If
					End If
					If oldrow <> 0 Then
						VC_Found = True
						
						' Each second window name is looked up in a sub-grid once; the result is
						' cached in tempar as "name#1" if found or "name#0" if not, and a "#0"
						' entry stops the row from being queued.
						If newwindowname <> "" Then
							Temp_part_2 = 0
							For TrySeq = 1 To TryCount
								If Mid(tempar(TryCount), 1, InStr(1, tempar(TryCount), "#") - 1) = newwindowname Then
									Temp_part_2 = 1
									If Mid(tempar(TryCount), InStr(1, tempar(TryCount), "#") + 1) = "0" Then
										VC_Found = False
										Exit For
									End If
								End If
							Next
							If Temp_part_2 = 0 Then
								VC_Pred = False
								With frmmain.MSFGsw(oldrow)
									For TrySeq = 0 To .Rows - 1
										' The sub-grid counts as having the window if a column 17
										' cell contains the name, compared without case, and also
										' a "+".
										If InStr(1, .TextMatrix(TrySeq, 17), newwindowname, vbTextCompare) > 0 AndAlso InStr(1, .TextMatrix(TrySeq, 17), "+") > 0 Then
											VC_Pred = True
											Exit For
										End If
									Next
								End With
								If VC_Pred = False Then VC_Found = False
								TryCount = TryCount + 1
								ReDim Preserve tempar(TryCount)
								If VC_Pred = False Then
									tempar(TryCount) = newwindowname & "#0"
								Else
									tempar(TryCount) = newwindowname & "#1"
								End If
							End If
						End If
						' A blank record, a key without "*" or a missing second name sends the row
						' to the queueing helper; only "*" keys with a second name take the direct
						' scan below.
						If VC_Found Then
							If Trim(bkup_fileColumn) = "" And Trim(rowval) = "" Then
								Call VC_SW_ProcessFormulaAddtoArray("", vc_row_Waitforupdate, oldrow, mainrow, vcwindowname, pending_process, proID, VersionCon_FileSave, True, False)
							Else
								If InStr(1, vc_row_Waitforupdate, "*") = 0 Then
									Call VC_SW_ProcessFormulaAddtoArray("", vc_row_Waitforupdate, oldrow, mainrow, vcwindowname, pending_process, proID, VersionCon_FileSave, True, False)
								ElseIf InStr(1, vc_row_Waitforupdate, "*") > 0 Then
									If newwindowname <> "" Then
										With frmmain.MSFGsw(oldrow)
											' The scan starts at the first sub-grid row whose
											' column 0 has a "+", so rows above it are never
											' searched.
											For VC_row_cat = 0 To .Rows - 1
												If InStr(1, .TextMatrix(VC_row_cat, 0), "+") > 0 Then
													Exit For
												End If
											Next
											Do While VC_row_cat <= .Rows - 1
												' Each pass finds the next category match from the
												' current position; 0 ends the Do loop.
												VC_row_cat = searchforcategory(frmmain.MSFGsw(oldrow), vc_row_Waitforupdate, VC_row_cat, 1, "")
												If VC_row_cat <> 0 Then
													catindex = InStr(1, vc_row_Waitforupdate, "*")
													For VC_row_cat = VC_row_cat To .Rows - 1
														OverHead_Applicable = False
														If InStr(1, .TextMatrix(VC_row_cat, 0), "+") > 0 Then
															If UCase(Trim(Mid(.TextMatrix(VC_row_cat, 0), 1, InStr(1, .TextMatrix(VC_row_cat, 0), "+") - 1))) = UCase(Trim(newwindowname)) Then
																OverHead_Applicable = True
															End If
														End If
														If OverHead_Applicable = True Then
															' Entries are appended as "window,column14 text|"
															' for every row in the block whose column 0 window
															' part equals the second name.
															wtx_processs_pending = wtx_processs_pending & newwindowname & "," & .TextMatrix(VC_row_cat, 14) & "|"
														End If
														' A block ends when the next row's column 14 no
														' longer equals the key; the position moves past it
														' and the outer search resumes from there.
														If VC_row_cat + 1 <= .Rows - 1 Then
															If Trim(.TextMatrix(VC_row_cat + 1, 14)) <> vc_row_Waitforupdate Then
																VC_row_cat = VC_row_cat + 1
																Exit For
															End If
														End If
													Next
												Else
													Exit Do
												End If
											Loop
										End With
									Else
										Call VC_SW_ProcessFormulaAddtoArray("", vc_row_Waitforupdate, oldrow, mainrow, vcwindowname, pending_process, proID, VersionCon_FileSave, True, False)
									End If
								End If
							End If
						End If
					End If
					
					' Once a row has matched, the loop stops where the next row's column 8 group
					' number differs from A_1.
					If A_1 <> 0 Then
						If rowvc + 1 <= frmmain.msfg1.Rows - 1 Then
							If InStr(1, frmmain.msfg1.TextMatrix(rowvc + 1, 8), ".") > 0 Then
								If A_1 <> Val(Mid(frmmain.msfg1.TextMatrix(rowvc + 1, 8), 1, InStr(1, frmmain.msfg1.TextMatrix(rowvc + 1, 8), ".") - 1)) Then
									Exit For
								End If
							End If
						End If
					End If
					oldrow = 0
				Next
				A_1 = 0
				ty_exp = ""
				oldrow = 0
				'' Sales Rates
			End If
		ElseIf UCase(Trim(vcwindowname)) <> "MAIN" Then
			oldrow = 0
			With frmmain.msfg1
				For I = 20 To .Rows - 1
					oldrow = 0
					vcrowwindow = Trim(.TextMatrix(I, 17))
					If InStr(1, vcrowwindow, "+") > 0 Then
						' Here the record's NewWindow value, not windowname, is compared with the
						' window part of column 17, without case; a null NewWindow matches
						' nothing.
						If Not IsDBNull(rsvmc("NewWindow").Value) AndAlso UCase(Trim(Mid(vcrowwindow, 1, InStr(1, vcrowwindow, "+") - 1))) = UCase(Trim(rsvmc("NewWindow").Value)) Then
							oldrow = CShort(Trim(Mid(vcrowwindow, InStr(1, vcrowwindow, "+") + 1)))
							If oldrow <> 0 Then
								' The record's fileversion and NewRow are passed along with the
								' sub-grid index and the main-grid row I.
								Call VC_SW_ProcessFormulaAddtoArray(rsvmc("fileversion").Value, rsvmc("NewRow").Value, oldrow, I, vcwindowname, pending_process, proID, VersionCon_FileSave, True, True)
							End If
						End If
					End If
				Next
			End With
		End If
		Exit Sub
		
ErrHandler:
		'Added to optimize opening process time
		If ay_First_part < 2022 Then
		Else
			' Redraw is restored to its entry value only under the same ay_First_part condition
			' that switched it off.
			frmmain.msfg1.[Redraw] = repaint_store
		End If
		' The error text is logged with the procedure name; the error is not raised again to the
		' caller.
		msglog(Err.Description & Space(10) & "Versionconversion_ProcessFormula", False, True)
	End Sub
End Module
