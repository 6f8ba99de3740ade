' Copies values from an old-year grid (MSFGYRCH) into sub-window grids of the main grid. The
' mapping rows come from the yearchange table. For each mapping record, the routine finds the
' matching block of rows in MSFGYRCH by scanning from the bottom up. It then locates, or for
' cross-window imports creates, the target sub-window in frmmain.MSFGsw and copies rows through
' CopyOldValuesToNewGridYRCH, calling processformula after copies. The rs_yrch1 recordset is
' handed to every copy call and stays open across consecutive records with the same newwindowname.
' At the end, flex_formul_proce_yrch receives the two permission strings that were passed to each
' add_araind call.
Partial Module ModYrch
	''' <summary>
	''' SameWindow selects mapping rows whose old and new window names are equal (True, the default)
	''' or differ (False). Only the False case can look up a target with GetDestSWindpos_YRCH or
	''' create one from listtext.
	''' </summary>
	Private Sub flexrows_import_yrch(ByRef ConnYrCh As ADODB.Connection, ByRef MSFGYRCH As AxwingridCAERPV1.Axwingrid, Optional ByRef SameWindow As Boolean = True)
		' Any runtime error jumps to the handler, which logs the error and closes both recordsets;
		' flex_formul_proce_yrch is then not called.
		On Error GoTo bakerrhandler
		Dim xxcol As String
		Dim xxmaxr As Integer
		Dim xxrow As Integer
		Dim i As Integer
		Dim precol As Integer
		Dim datasourcetable As String
		Dim windowrecfld As String
		Dim yearrecfld As String
		Dim toprecfld As String
		Dim srcrow As Integer
		Dim ARAFound As Boolean
		Dim l As Integer
		Dim k As Byte
		Dim frmgridnewrow As Integer
		Dim oldwindowname As String
		Dim newwindowname As String
		Dim windowname As String
		Dim crdrstring As String
		Dim rsYrCh As New ADODB.Recordset
		Dim destwenum As Integer
		Dim off_newfmt_colnum As Integer
		Dim cellprevval As String
		Dim cellcomp As String
		Dim actual_oldrow As Integer
		Dim matchcount As Integer
		Dim firsttime As Boolean
		Dim firstrowmatched As Boolean
		Dim OpeningBalInfoSI As String
		Dim open_Permission As String
		Dim open_Permission_broughtforward As String
		Dim statuschar As String

		Dim Sl_listcat As String
		Dim rs_yrch1 As ADODB.Recordset
		Dim Sl_oldfirstrow As Integer

		open_Permission = ""
		open_Permission_broughtforward = ""
		Sl_listcat = ""
		rs_yrch1 = New ADODB.Recordset

		' Joins characters 3-4 and 8-9 of txtname(2); for example "AB1234CD56" gives "12" & "D5" =
		' "12D5".
		yearrecfld = Mid(frmmain.txtname(2).Text, 3, 2) & Mid(frmmain.txtname(2).Text, 8, 2)
		' Doubling single quotes lets the status character sit inside the quoted SQL literal
		' below.
		statuschar = Replace(CurStatus_Char, "'", "''")
		' All six queries keep rows whose Status lacks statuschar or is null, and whose oldindex
		' contains '*' but no '['. GST_Software = 1 keeps only GST = 'YES' rows. Otherwise, from
		' ay_First_part 2018 on, those rows are excluded, and before 2018 GST is ignored.
		If SameWindow = True Then
			If GST_Software <> 1 Then
				If ay_First_part < 2018 Then
					rsYrCh.Open("SELECT * FROM yearchange where (instr(1,yearchange.Status,'" & statuschar & "')<=0 " & " or isnull(yearchange.status) = true) and instr(1,yearchange.oldindex,'*')>0 and " & " instr(1,yearchange.oldindex,'[')=0 " & " and yearchange.oldwindowname=yearchange.newwindowname", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				Else
					rsYrCh.Open("SELECT * FROM yearchange where (instr(1,yearchange.Status,'" & statuschar & "')<=0 " & " or isnull(yearchange.status) = true) and instr(1,yearchange.oldindex,'*')>0 and " & " instr(1,yearchange.oldindex,'[')=0 " & " and yearchange.oldwindowname=yearchange.newwindowname and (ucase(trim(yearchange.GST))<>'YES' or isnull(yearchange.GST) = true)", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				End If
			Else
				rsYrCh.Open("SELECT * FROM yearchange where (instr(1,yearchange.Status,'" & statuschar & "')<=0 " & " or isnull(yearchange.status) = true) and instr(1,yearchange.oldindex,'*')>0 and " & " instr(1,yearchange.oldindex,'[')=0 " & " and yearchange.oldwindowname=yearchange.newwindowname and ucase(trim(yearchange.GST))='YES'", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			End If
		Else
			If GST_Software <> 1 Then
				If ay_First_part < 2018 Then
					rsYrCh.Open("SELECT * FROM yearchange where (instr(1,yearchange.Status,'" & statuschar & "')<=0 " & " or isnull(yearchange.status) = true) and instr(1,yearchange.oldindex,'*')>0 and " & " instr(1,yearchange.oldindex,'[')=0 " & " and yearchange.oldwindowname<>yearchange.newwindowname", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				Else
					rsYrCh.Open("SELECT * FROM yearchange where (instr(1,yearchange.Status,'" & statuschar & "')<=0 " & " or isnull(yearchange.status) = true) and instr(1,yearchange.oldindex,'*')>0 and " & " instr(1,yearchange.oldindex,'[')=0 " & " and yearchange.oldwindowname<>yearchange.newwindowname and (ucase(trim(yearchange.GST))<>'YES' or isnull(GST) = true)", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				End If
			Else
				rsYrCh.Open("SELECT * FROM yearchange where (instr(1,yearchange.Status,'" & statuschar & "')<=0 " & " or isnull(yearchange.status) = true) and instr(1,yearchange.oldindex,'*')>0 and " & " instr(1,yearchange.oldindex,'[')=0 " & " and yearchange.oldwindowname<>yearchange.newwindowname and ucase(trim(yearchange.GST))='YES'", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			End If
		End If

		' With no matching mappings the loop is skipped and only the closing steps run.
		If Not (rsYrCh.EOF = True Or rsYrCh.BOF = True) Then
			rsYrCh.MoveFirst()
			Do While Not (rsYrCh.EOF)
				toprecfld = ""
				' Skips null names, MAIN, GST, names starting with FRM, and names whose first
				' three characters are WTX or 92E (case-insensitive). An empty trimmed name is
				' also skipped, because InStr of an empty string returns 1.
				If IsDBNull(rsYrCh.Fields("oldwindowname").Value) OrElse UCase(Trim(rsYrCh.Fields("oldwindowname").Value)) = "MAIN" OrElse UCase(Mid(Trim(rsYrCh.Fields("oldwindowname").Value), 1, 3)) = "FRM" OrElse InStr(1, "WTX,92E", Mid(Trim(rsYrCh.Fields("oldwindowname").Value), 1, 3), CompareMethod.Text) <> 0 OrElse UCase(Trim(rsYrCh.Fields("oldwindowname").Value)) = "GST" Then GoTo skiprec
				oldwindowname = Trim(rsYrCh.Fields("oldwindowname").Value)
				newwindowname = Trim(rsYrCh.Fields("newwindowname").Value)
				OpeningBalInfoSI = ""
				' Arguments are forwarded to the copy routine as opening-balance data only from
				' 2018 on.
				If ay_First_part >= 2018 Then
					If (Not (IsDBNull(rsYrCh.Fields("Arguments").Value))) Then
						'Opening Bal  Check
						OpeningBalInfoSI = rsYrCh.Fields("Arguments").Value
						'End of Opening Bal Check
					End If
				End If
				' For cross-window imports, Arguments also supplies ListCat for the target lookup
				' and AddToExistingList; only the text "YES" sets ARAFound.
				If SameWindow = False Then
					Sl_listcat = ""
					ARAFound = False
					If (Not (IsDBNull(rsYrCh.Fields("Arguments").Value))) Then
						Sl_listcat = ModProcessFormula.getArgColVal("ListCat", rsYrCh.Fields("Arguments").Value)

						ARAFound = IIf(UCase(Trim(ModProcessFormula.getArgColVal("AddToExistingList", rsYrCh.Fields("Arguments").Value))) = "YES", True, False)
					End If
				End If
				' oldindex is matched against column 14 of old-grid rows, and newindex against
				' column 14 of target sub-window rows.
				datasourcetable = Trim(rsYrCh.Fields("oldindex").Value)

				windowrecfld = Trim(rsYrCh.Fields("newindex").Value)
				' Same-window imports need CheckSubwindowCount to be True; cross-window imports
				' always go ahead.
				If CheckSubwindowCount(newwindowname, MSFGYRCH, frmmain.msfg1) = True Or SameWindow = False Then
					' xxrow is the upper bound for the bottom-up search of msfg1, and it is
					' lowered after each processed block.
					xxrow = frmmain.msfg1.Rows - 1
					' Column 0 holds labels of the form "name+n". toprecfld holds the last
					' processed label, so later rows with that label are passed over.
					For xxmaxr = MSFGYRCH.Rows - 1 To 1 Step -1
						xxcol = Trim(MSFGYRCH.TextMatrix(xxmaxr, 0))
						If toprecfld = xxcol Or xxcol = "" Then
						ElseIf InStr(1, xxcol, "+") > 0 Then
							' The text before '+' must equal oldwindowname, ignoring case; for
							' example "SALES+3" matches "Sales".
							If UCase(Trim(Mid(xxcol, 1, InStr(1, xxcol, "+") - 1))) = UCase(Trim(oldwindowname)) Then
								toprecfld = Trim(MSFGYRCH.TextMatrix(xxmaxr, 0))

								' Walks up to the nearest row whose column 14 equals oldindex,
								' which is the bottom of the block; if no row matches, precol ends
								' at 0.
								For precol = xxmaxr To 1 Step -1
									If Trim(MSFGYRCH.TextMatrix(precol, 14)) = datasourcetable Then
										Exit For
									End If
								Next precol

								' Climbs while the previous row keeps the same column 14 and
								' column 0 label, so Sl_oldfirstrow becomes the block's first row.
								' For example, if rows 10-12 match and row 9 differs, precol = 12
								' and Sl_oldfirstrow = 10.
								For Sl_oldfirstrow = precol To 1 Step -1
									If Trim(MSFGYRCH.TextMatrix(Sl_oldfirstrow - 1, 14)) <> datasourcetable Or Trim(MSFGYRCH.TextMatrix(Sl_oldfirstrow - 1, 0)) <> toprecfld Then Exit For
								Next Sl_oldfirstrow

								' Moving the loop index to the block's first row makes scanning
								' resume above the block.
								xxmaxr = Sl_oldfirstrow

								'Condition to check whether the control comes from a different window (importing supporting file) or not
								If SameWindow = False Then
									If Not (IsDBNull(rsYrCh.Fields("listtext").Value)) Then
										crdrstring = rsYrCh.Fields("listtext").Value
									Else
										crdrstring = ""
									End If
									' A result of 0 means no target sub-window exists, and
									' frmgridnewrow is then used as the main-grid row for a new
									' entry built from listtext.
									srcrow = GetDestSWindpos_YRCH(MSFGYRCH, frmmain.msfg1, xxcol, newwindowname, Sl_listcat, frmgridnewrow)
									If srcrow = 0 Then

										If crdrstring <> "" Then
											' If the entry is accepted and column 17 of that row
											' names the new window, create_subwindow_yrch builds
											' the sub-window. The number after '+' in column 17
											' becomes srcrow; for example "LOANS+4" gives 4.
											If checkAndInputData(frmmain.msfg1, crdrstring, frmgridnewrow, 1, frmmain.txtinput, True, "MAIN", "$%TDSXMLIMPORT$%", 0, 0, False, -1, False, "") Then
												If UCase(Trim(frmmain.msfg1.TextMatrix(frmgridnewrow, 17))) = UCase(Trim(newwindowname)) Then
													create_subwindow_yrch(frmmain.msfg1, UCase(Trim(newwindowname)), frmgridnewrow, False, 0, False)
													If InStr(1, frmmain.msfg1.TextMatrix(frmgridnewrow, 17), "+") > 0 Then
														srcrow = CShort(Mid(frmmain.msfg1.TextMatrix(frmgridnewrow, 17), InStr(1, frmmain.msfg1.TextMatrix(frmgridnewrow, 17), "+") + 1))
													End If
												End If
											End If
										End If
									End If
								Else    'If SameWindow = False Then
									' For same-window imports, the main grid is searched from
									' xxrow down to row 20 for a column 17 value "name+n" with a
									' matching name. Rows below 20 are never searched.
									srcrow = 0
									For frmgridnewrow = xxrow To 20 Step -1
										If InStr(1, frmmain.msfg1.TextMatrix(frmgridnewrow, 17), "+") > 0 Then
											If UCase(Trim(Mid(frmmain.msfg1.TextMatrix(frmgridnewrow, 17), 1, InStr(1, frmmain.msfg1.TextMatrix(frmgridnewrow, 17), "+") - 1))) = UCase(Trim(newwindowname)) Then
												srcrow = CShort(Mid(frmmain.msfg1.TextMatrix(frmgridnewrow, 17), InStr(1, frmmain.msfg1.TextMatrix(frmgridnewrow, 17), "+") + 1))
												Exit For
											End If
										End If
									Next frmgridnewrow
								End If
								If srcrow > 0 Then
									l = 0
									k = 0
									' k is fixed at the first target row whose column 14 equals
									' newindex. The checked column is 3 if column 19 contains "F",
									' otherwise 1. k becomes 1 when the backslash-wrapped
									' newcolumn lacks that column number, and 2 when it has it.
									' For example, newcolumn "1\5" becomes "\1\5\", which contains
									' "\1\", so a row without "F" gets k = 2.
									For i = 0 To (frmmain.MSFGsw.Item(srcrow).Rows - 1)
										If Trim(frmmain.MSFGsw.Item(srcrow).TextMatrix(i, 14)) = windowrecfld Then
											If k = 0 Then
												If InStr(1, "\" & rsYrCh.Fields("newcolumn").Value.ToString & "\", IIf(InStr(1, frmmain.MSFGsw.Item(srcrow).TextMatrix(i, 19) & "\", "F") > 0, "\" & CStr(CByte(3)) & "\", "\" & CStr(CByte(1)) & "\")) = 0 Then
													k = 1
												Else
													k = 2
												End If
											End If
											' k = 1 also requires oldindex to equal newindex. The
											' l-th target row receives the l-th old row in the
											' block that has a non-empty column 3 (for "F" rows)
											' or column 1.
											If UCase(Trim(datasourcetable)) = UCase(Trim(windowrecfld)) And k = 1 Then
												l = l + 1
												matchcount = 0
												firsttime = False
												' For example, if old rows 10-12 hold "", "x", "y",
												' then l = 1 uses row 11 and l = 2 uses row 12. With
												' fewer non-empty rows, firsttime stays False and
												' nothing is copied.
												For actual_oldrow = Sl_oldfirstrow To precol
													If IIf(InStr(1, frmmain.MSFGsw.Item(srcrow).TextMatrix(i, 19), "F") > 0, Trim(MSFGYRCH.TextMatrix(actual_oldrow, 3)), Trim(MSFGYRCH.TextMatrix(actual_oldrow, 1))) <> "" Then
														matchcount = matchcount + 1
														If matchcount = l Then firsttime = True : Exit For
													End If
												Next actual_oldrow
												If firsttime = True Then
													CopyOldValuesToNewGridYRCH(frmmain.MSFGsw.Item(srcrow), i, CStr(rsYrCh.Fields("newcolumn").Value), actual_oldrow, CStr(rsYrCh.Fields("oldcolumn").Value), False, CStr(rsYrCh.Fields("oldwindowname").Value), CStr(rsYrCh.Fields("oldindex").Value), CStr(rsYrCh.Fields("newwindowname").Value), CStr(rsYrCh.Fields("newindex").Value), False, OpeningBalInfoSI, rs_yrch1)
													rowsel = i
													Call processformula(frmmain.MSFGsw.Item(srcrow), i, False, False, False, False, False, False, "", 0)
												End If

												' Stops once the next row leaves the target block.
												If (i < (frmmain.MSFGsw.Item(srcrow).Rows - 1) AndAlso Trim(frmmain.MSFGsw.Item(srcrow).TextMatrix(i + 1, 14)) <> windowrecfld) Then Exit For
											ElseIf k = 2 Then   'If UCase(Trim(datasourcetable)) = UCase(Trim(windowrecfld)) And k = 1 Then
												Dim temp_addneword As Integer
												' Plain k = 2 jumps i to the block's last row, so
												' copies go after the existing rows. With
												' AddToExistingList on a cross-window import, the
												' block start is kept so that each old row can be
												' matched against existing entries.
												If SameWindow = True Or ARAFound = False Then
													For temp_addneword = i To frmmain.MSFGsw.Item(srcrow).Rows - 1
														If Trim(frmmain.MSFGsw.Item(srcrow).TextMatrix(temp_addneword, 14)) <> windowrecfld Then Exit For
													Next temp_addneword
													i = temp_addneword - 1

													firstrowmatched = True
												Else
													off_newfmt_colnum = i

												End If

												For actual_oldrow = Sl_oldfirstrow To precol
													firsttime = False
													If SameWindow = False And ARAFound = True Then
														' Each old row restarts the match at the target
														' block's first row.
														i = off_newfmt_colnum
														firstrowmatched = False
														destwenum = IIf(InStr(1, MSFGYRCH.TextMatrix(i, 19), "F") > 0, CByte(3), CByte(1))
														' The key is the text before ':' (or ":" if nothing
														' precedes it), otherwise the text before a double
														' space, then uppercased through
														' GetModifiedListText. For example, "Rent  ABC"
														' gives "Rent".
														cellprevval = Trim(MSFGYRCH.TextMatrix(actual_oldrow, destwenum))
														If cellprevval <> "" Then
															If InStr(1, cellprevval, ":") > 0 Then
																cellprevval = Trim(Mid(cellprevval, 1, InStr(1, cellprevval, ":") - 1))
																If cellprevval = "" Then cellprevval = ":"
															Else
																If InStr(1, cellprevval, Space(2)) > 0 Then
																	cellprevval = Trim(Mid(cellprevval, 1, InStr(1, cellprevval, Space(2)) - 1))
																End If
															End If
															cellprevval = GetModifiedListText(MSFGYRCH, newwindowname, UCase(cellprevval), actual_oldrow, "", False, False)
														End If

														' A target row with the same normalised text has its
														' full cell text written back into the old grid, so
														' the copy lands on that existing row. Leaving the
														' block backs i up to the block's last row with
														' firstrowmatched True, and running past the grid's
														' end does the same at 239.
														Do Until i > (frmmain.MSFGsw.Item(srcrow).Rows - 1)
															If Trim(frmmain.MSFGsw.Item(srcrow).TextMatrix(i, 14)) = windowrecfld Then

																destwenum = IIf(InStr(1, frmmain.MSFGsw.Item(srcrow).TextMatrix(i, 19), "F") > 0, CByte(3), CByte(1))
																If cellprevval <> "" Then
																	cellcomp = Trim(frmmain.MSFGsw.Item(srcrow).TextMatrix(i, destwenum))
																	If InStr(1, cellcomp, ":") > 0 Then
																		cellcomp = Trim(Mid(cellcomp, 1, InStr(1, cellcomp, ":") - 1))
																		If cellcomp = "" Then cellcomp = ":"
																	Else
																		If InStr(1, cellcomp, Space(2)) > 0 Then
																			cellcomp = Trim(Mid(cellcomp, 1, InStr(1, cellcomp, Space(2)) - 1))
																		End If
																	End If
																	cellcomp = UCase(cellcomp)
																	If cellprevval = cellcomp Then
																		MSFGYRCH.TextMatrix(actual_oldrow, destwenum) = frmmain.MSFGsw.Item(srcrow).TextMatrix(i, destwenum)
																		Exit Do
																	End If
																End If
															Else
																i = i - 1
																firstrowmatched = True
																Exit Do
															End If
															i = i + 1
														Loop
														If i > (frmmain.MSFGsw.Item(srcrow).Rows - 1) Then i = i - 1 : firstrowmatched = True
													End If
													' From 2020, rows marked $%FirstcolNR$% in column 27
													' accept any old row whose input columns are not all
													' empty. Other rows need a non-empty column 3 or 1.
													' Both cases also need IsConditionColumnAcceptable.
													If ((ay_First_part >= 2020 And InStr(1, frmmain.MSFGsw.Item(srcrow).TextMatrix(i, 27), "$%FirstcolNR$%", vbTextCompare) > 0)) Then
														If Not ipcol_empty(MSFGYRCH, actual_oldrow, False, True) AndAlso IsConditionColumnAcceptable(MSFGYRCH, rsYrCh, actual_oldrow, srcrow) = True Then
															firsttime = True
														End If
													ElseIf IIf(InStr(1, frmmain.MSFGsw.Item(srcrow).TextMatrix(i, 19), "F") > 0, Trim(MSFGYRCH.TextMatrix(actual_oldrow, 3)), Trim(MSFGYRCH.TextMatrix(actual_oldrow, 1))) <> "" AndAlso IsConditionColumnAcceptable(MSFGYRCH, rsYrCh, actual_oldrow, srcrow) = True Then
														firsttime = True
													End If

													If firsttime = True Then
														rowsel = i
														If SameWindow = False Then
															' The copy result decides progress: only on success
															' is the formula run and i moved to the next row.
															' Cross-window imports pass firstrowmatched and
															' ARAFound, while same-window imports always pass
															' True and False.
															firsttime = CopyOldValuesToNewGridYRCH(frmmain.MSFGsw.Item(srcrow), i, CStr(rsYrCh.Fields("newcolumn").Value), actual_oldrow, CStr(rsYrCh.Fields("oldcolumn").Value), firstrowmatched, CStr(rsYrCh.Fields("oldwindowname").Value), CStr(rsYrCh.Fields("oldindex").Value), CStr(rsYrCh.Fields("newwindowname").Value), CStr(rsYrCh.Fields("newindex").Value), ARAFound, OpeningBalInfoSI, rs_yrch1)
														Else
															firsttime = CopyOldValuesToNewGridYRCH(frmmain.MSFGsw.Item(srcrow), i, CStr(rsYrCh.Fields("newcolumn").Value), actual_oldrow, CStr(rsYrCh.Fields("oldcolumn").Value), True, CStr(rsYrCh.Fields("oldwindowname").Value), CStr(rsYrCh.Fields("oldindex").Value), CStr(rsYrCh.Fields("newwindowname").Value), CStr(rsYrCh.Fields("newindex").Value), False, OpeningBalInfoSI, rs_yrch1)
														End If
														If firsttime = True Then
															Call processformula(frmmain.MSFGsw.Item(srcrow), i, True, False, False, False, False, False, "", 0)
															i = i + 1
														End If
													End If
												Next actual_oldrow
												' A final recalculation runs on the row where
												' copying stopped. For "F" rows, gen_SlNo is called
												' for the block named in column 14.
												rowsel = i
												Call processformula(frmmain.MSFGsw.Item(srcrow), i, False, False, False, False, False, False, "", 0)
												If InStr(1, UCase(frmmain.MSFGsw.Item(srcrow).TextMatrix(i, 19)), "F") > 0 Then
													Call gen_SlNo(frmmain.MSFGsw.Item(srcrow), frmmain.MSFGsw.Item(srcrow).TextMatrix(i, 14), 1)
												End If
												' A k = 2 block is handled in one pass, so the row
												' loop ends here.
												Exit For
											End If
										End If
									Next i

									Call add_araind(srcrow, frmgridnewrow, open_Permission, open_Permission_broughtforward)
									' The next main-grid search then starts above the row just
									' used.
									xxrow = frmgridnewrow - 1
								End If
							End If
						End If
						' The MAIN label marks the top of the old grid's window rows, so scanning
						' stops there.
						If UCase(Trim(MSFGYRCH.TextMatrix(xxmaxr, 0))) = "MAIN" Then
							Exit For
						End If
					Next xxmaxr
				End If
skiprec:
				' rs_yrch1 stays open while the next record has the same or a null newwindowname.
				' It is closed when the name changes or the records run out.
				windowname = rsYrCh.Fields("newwindowname").Value
				rsYrCh.MoveNext()
				If Not (rsYrCh.EOF = True Or rsYrCh.BOF = True) Then
					If IsDBNull(rsYrCh.Fields("newwindowname").Value) OrElse windowname = rsYrCh.Fields("newwindowname").Value Then
					ElseIf rs_yrch1.State = ADODB.ObjectStateEnum.adStateOpen Then
						rs_yrch1.Close()
					End If
				Else
					If rs_yrch1.State = ADODB.ObjectStateEnum.adStateOpen Then
						rs_yrch1.Close()
					End If
				End If
			Loop

		End If

		If rsYrCh.State = ADODB.ObjectStateEnum.adStateOpen Then
			rsYrCh.Close()
		End If
		' Runs only after every mapping record has been processed, using the permission strings
		' gathered in the loop.
		flex_formul_proce_yrch(open_Permission, open_Permission_broughtforward)
		Exit Sub
bakerrhandler:
		' The routine's name is appended to the log entry, so the source of the error can be
		' identified.
		msglog(Err.Description & Space(10) & "flexrows_import_yrch", False, True)
		Call close_recordsetcommon(rs_yrch1, 0, 0, True)
		Call close_recordsetcommon(rsYrCh, 0, 0, True)
	End Sub
End Module
