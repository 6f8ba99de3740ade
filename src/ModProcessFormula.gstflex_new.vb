' Groups rows of one category in msfg1 that share key-column values with the current row
' (filemodule.frow). It then writes into each group row a pipe-and-backtick encoded summary of
' copied values, column sums, IO types and a next-indicator taken from column 8. The formula rows
' come from argStr and are loaded into a hidden winhidegrid, which also gets working columns that
' carry running results from row to row. A first pass reconciles the key saved per formula row in
' column 35 under PROCESSGSTFLEX, a second pass scans the category's rows to build up matches, and
' a final pass writes the results back and issues IO calls through GetOrPutStr. The function
' returns formula row 0's put-column text for the current row, and errors are logged through
' msglog.
Option Strict Off
Option Explicit On

Imports TelvaNix.modFunction
Imports TelvaNix.modTB
Imports TelvaNix.modFunction4
Partial Module ModProcessFormula

	''' <summary>
	''' msfg1 is read and written in place; argStr must have at least two comma-separated parts,
	''' since part 1 holds the formula rows.
	''' </summary>
	Public Function gstflex_new(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal argStr As String) As String

		gstflex_new = ""
		On Error GoTo ErrHandler

		Dim val_matched As Boolean = False
		Dim sum_vals_cnt As Integer = 0
		Dim arg_arr() As String
		Dim frm_cols_arr() As String
		Dim frm_cols_cnt As Integer
		Dim frm_rows_arr() As String
		Dim frm_rows_cnt As Integer
		Dim arg_cnt As Integer
		Dim colno As Integer
		Dim sch_shortname As String
		Dim nxtind_val As String
		Dim nxtind_col As Integer
		Dim match_cols_arr() As String
		Dim match_cols_cnt As Integer
		Dim match_vals_arr() As String
		Dim match_vals_cnt As Integer
		Dim row_val As String
		Dim key_str As String
		Dim saved_key_prev() As String
		Dim saved_keys_arr() As String
		Dim saved_keys_cnt As Integer
		Dim cur_val As String
		Dim copy_cols_arr() As String
		Dim copy_cols_cnt As Integer
		Dim cell_val As String
		Dim key_i As Integer
		Dim frm_i As Integer
		Dim save_key As Boolean
		Dim skip_col As Integer
		Dim io_flag As String
		Dim io_in_cols_arr() As String
		Dim io_in_cols_cnt As Integer
		Dim use_saved_key() As Boolean
		Dim io_cols_arr() As String
		Dim io_cols_cnt As Integer
		Dim io_str As String = ""
		sch_shortname = ""
		Dim io_col As Integer
		Dim io_out_i As Integer
		Dim col_i As Integer
		Dim part_i As Integer
		Dim key_cols_arr() As String
		Dim key_cols_cnt As Integer
		Dim rows_arr() As String
		Dim rows_cnt As Integer
		Dim rows_str As String
		Dim rows_col As Integer
		Dim key_matched As Boolean
		Dim msfg2 As winhidegrid
		Dim msg_text As String
		Dim no_col As Integer
		Dim nxtind_str As String
		Dim io_out_cols_arr() As String
		Dim io_out_cols_cnt As Integer
		Dim pcm_str As String
		Dim yes_col As Integer
		Dim type2_cols_arr() As String
		Dim type2_cols_cnt As Integer
		Dim type2_vals_arr() As String
		Dim type2_vals_cnt As Integer
		Dim rowno As Integer
		Dim agg_col As Integer
		Dim agg_str As String = ""
		rows_str = ""
		io_flag = ""
		Dim match_row As Integer
		Dim match_row_col As Integer
		Dim startrow As Integer
		Dim row_i As Integer
		Dim sum_cols_arr() As String
		Dim sum_cols_cnt As Integer
		Dim put_col As String
		Dim saved_key() As String
		Dim new_space_val As String
		Dim part_val As String
		Dim old_avoid_io As Byte
		Dim io_type As String
		Dim space_val As String
		Dim sum_vals_arr() As String = Nothing
		key_str = ""
		nxtind_val = ""

		' Only arg_arr(1) is read. Formula rows inside it are separated by "$%U$%" and their
		' fields by "|". As used below, the fields are: 0 type (TYPE2 or other), 1 put column, 2
		' key columns, 3 copy columns, 4 sum columns, 5 IO-in columns, 6 message text, 7 IO
		' columns, 8 IO-out columns, 9 and 10 match columns and values, 11 and 12 TYPE2 columns
		' and values. Lists use "`", while the match and TYPE2 lists use "`V`".
		arg_arr = Split(argStr, ",")
		If argStr = "" Then
			arg_cnt = -1
		Else
			arg_cnt = UBound(arg_arr)
		End If
		frm_rows_arr = Split(arg_arr(1), "$%U$%")
		If arg_arr(1) = "" Then
			frm_rows_cnt = -1
		Else
			frm_rows_cnt = UBound(frm_rows_arr)
		End If
		Dim sum_col As Integer
		Dim sum_str As String = ""
		msfg2 = New winhidegrid
		' There is one grid row per formula row, and the column count grows to the widest formula
		' row so that ragged rows fit.
		msfg2.Rows = frm_rows_cnt + 1
		Dim row_space_val As String
		For rowno = LBound(frm_rows_arr) To frm_rows_cnt
			frm_cols_arr = Split(frm_rows_arr(rowno), "|")
			If frm_rows_arr(rowno) = "" Then
				frm_cols_cnt = -1
			Else
				frm_cols_cnt = UBound(frm_cols_arr)
			End If
			If rowno = 0 Then
				msfg2.Cols = frm_cols_cnt + 1
				' The category name is the first field of formula row 0 with "@" removed and
				' everything from the first "IN" (case-insensitive) cut off. For "@SALESIN3",
				' InStr finds "IN" at 6 and Mid keeps 5 characters, giving "SALES". A name such as
				' "LINE" would be cut to "L".
				sch_shortname = Replace(frm_cols_arr(0), "@", "")
				If InStr(1, sch_shortname, "IN", CompareMethod.Text) > 0 Then
					sch_shortname = Mid(sch_shortname, 1, InStr(1, sch_shortname, "IN", CompareMethod.Text) - 1)
				End If
			End If
			If msfg2.Cols < frm_cols_cnt + 1 Then
				msfg2.Cols = frm_cols_cnt + 1
			End If
			For colno = LBound(frm_cols_arr) To frm_cols_cnt
				msfg2.TextMatrix(rowno, colno) = frm_cols_arr(colno)
			Next
		Next
		' Nine working columns are appended after the widest formula row: aggregated copy/IO text,
		' IO text, next-indicator, matched row list, sums, match-yes flag, match-no flag, TYPE2
		' match row and skip marker. With 13 formula columns (0..12) they land on columns 13
		' through 21.
		msfg2.Cols = msfg2.Cols + 1
		agg_col = msfg2.Cols - 1
		msfg2.Cols = msfg2.Cols + 1
		io_col = msfg2.Cols - 1
		msfg2.Cols = msfg2.Cols + 1
		nxtind_col = msfg2.Cols - 1
		msfg2.Cols = msfg2.Cols + 1
		rows_col = msfg2.Cols - 1
		msfg2.Cols = msfg2.Cols + 1
		sum_col = msfg2.Cols - 1
		msfg2.Cols = msfg2.Cols + 1
		yes_col = msfg2.Cols - 1
		msfg2.Cols = msfg2.Cols + 1
		no_col = msfg2.Cols - 1
		msfg2.Cols = msfg2.Cols + 1
		match_row_col = msfg2.Cols - 1
		msfg2.Cols = msfg2.Cols + 1
		skip_col = msfg2.Cols - 1
		' A formula row whose put column already holds text on the current row is marked SKIP and
		' takes no part in scanning or writing back.
		For frm_i = 0 To msfg2.Rows - 1
			If Trim(msfg1.TextMatrix(filemodule.frow, CInt(msfg2.TextMatrix(frm_i, 1)))) <> "" Then
				msfg2.TextMatrix(frm_i, skip_col) = "SKIP"
			End If
		Next
		' The key columns used here come from formula row 0 and serve every formula row in the
		' loop below.
		key_cols_arr = Split(msfg2.TextMatrix(0, 2), "`")
		If msfg2.TextMatrix(0, 2) = "" Then
			key_cols_cnt = -1
		Else
			key_cols_cnt = UBound(key_cols_arr)
		End If
		' Scanning starts at the row that searchforcategory returns for the category name.
		startrow = searchforcategory(msfg1, sch_shortname, 0, 0, "")
		' Each array is indexed by formula row. saved_key holds the key saved in column 35,
		' saved_key_prev holds a saved key that differed from the current key and was replaced,
		' and use_saved_key says whether the saved key stands in for the current row's key.
		ReDim use_saved_key(frm_rows_cnt)
		ReDim saved_key_prev(frm_rows_cnt)
		ReDim saved_key(frm_rows_cnt)
		For frm_i = 0 To msfg2.Rows - 1
			key_str = ""
			' Column 35 is reread on every iteration, so a slot rewritten for an earlier formula
			' row is seen by the next one.
			space_val = getSpaceColSpecialStringValues(msfg1.TextMatrix(filemodule.frow, 35), "PROCESSGSTFLEX", 0)
			saved_keys_arr = Split(space_val, "$%U$%")
			If space_val = "" Then
				saved_keys_cnt = -1
			Else
				saved_keys_cnt = UBound(saved_keys_arr)
			End If
			' Key text lists each key column as "#col$value|", so key columns "5`7" holding A and
			' B give "#5$A|#7$B|". One blank key column empties the whole key, so a partial key is
			' never kept.
			For key_i = LBound(key_cols_arr) To key_cols_cnt
				If Trim(msfg1.TextMatrix(filemodule.frow, CInt(key_cols_arr(key_i)))) <> "" Then
					key_str = key_str & "#" & key_cols_arr(key_i) & "$" & msfg1.TextMatrix(filemodule.frow, CInt(key_cols_arr(key_i))) & "|"
				Else
					key_str = ""
					Exit For
				End If
			Next
			' When column 35 has no PROCESSGSTFLEX list yet, nothing is compared or rebuilt here;
			' the first save happens in the write-back pass.
			If saved_keys_cnt <> -1 Then
				If Not saved_keys_cnt < frm_i Then
					saved_key(frm_i) = saved_keys_arr(frm_i)
				End If
				' When the current key differs from the saved slot (ignoring case and surrounding
				' spaces), the list is rebuilt with the current key at this formula row's position
				' and the other slots copied. Missing slots become empty parts. The old non-empty
				' key is kept in saved_key_prev so its former group can still be found.
				If UCase(Trim(saved_key(frm_i))) <> UCase(Trim(key_str)) Then
					new_space_val = ""
					For part_i = 0 To msfg2.Rows - 1
						part_val = ""
						If part_i = frm_i Then
							part_val = key_str
						Else
							If saved_keys_cnt <> -1 Then
								If Not saved_keys_cnt < part_i Then
									part_val = saved_keys_arr(part_i)
								End If
							End If
						End If
						If part_i = 0 Then
							new_space_val = part_val
						Else
							new_space_val = new_space_val & "$%U$%" & part_val
						End If
					Next
					msfg1.TextMatrix(filemodule.frow, 35) = SetSpaceColSpecialStringValues(msfg1.TextMatrix(filemodule.frow, 35), "PROCESSGSTFLEX", new_space_val, 0)
					If saved_key(frm_i) <> "" Then
						saved_key_prev(frm_i) = saved_key(frm_i)
					End If
				End If
			End If
			' The saved key stands in only when a key was saved and the current key is empty
			' because a key column is blank, so the row is still matched against its former group.
			If saved_keys_cnt <> -1 Then
				If Trim(saved_key(frm_i)) <> "" And Trim(key_str) = "" Then
					use_saved_key(frm_i) = True
				Else
					use_saved_key(frm_i) = False
				End If
			Else
				use_saved_key(frm_i) = False
			End If
		Next
		' Only the contiguous block of rows whose column 14 equals the category name is scanned;
		' the first row with another category ends the scan.
		For row_i = startrow To msfg1.Rows - 1
			If msfg1.TextMatrix(row_i, 14) = sch_shortname Then
				key_str = ""
				' Each formula row's running results are loaded from its working columns, updated
				' for this grid row, and stored back before the next formula row. This keeps
				' per-formula-row state across grid rows without separate arrays.
				For frm_i = 0 To msfg2.Rows - 1
					If UCase(Trim(msfg2.TextMatrix(frm_i, skip_col))) <> "SKIP" Then
						put_col = msfg2.TextMatrix(frm_i, 1)
						key_cols_arr = Split(msfg2.TextMatrix(frm_i, 2), "`")
						If msfg2.TextMatrix(frm_i, 2) = "" Then
							key_cols_cnt = -1
						Else
							key_cols_cnt = UBound(key_cols_arr)
						End If
						copy_cols_arr = Split(msfg2.TextMatrix(frm_i, 3), "`")
						If msfg2.TextMatrix(frm_i, 3) = "" Then
							copy_cols_cnt = -1
						Else
							copy_cols_cnt = UBound(copy_cols_arr)
						End If
						sum_cols_arr = Split(msfg2.TextMatrix(frm_i, 4), "`")
						If msfg2.TextMatrix(frm_i, 4) = "" Then
							sum_cols_cnt = -1
						Else
							sum_cols_cnt = UBound(sum_cols_arr)
						End If
						io_in_cols_arr = Split(msfg2.TextMatrix(frm_i, 5), "`")
						If msfg2.TextMatrix(frm_i, 5) = "" Then
							io_in_cols_cnt = -1
						Else
							io_in_cols_cnt = UBound(io_in_cols_arr)
						End If
						msg_text = msfg2.TextMatrix(frm_i, 6)
						match_cols_arr = Split(msfg2.TextMatrix(frm_i, 9), "`V`")
						If msfg2.TextMatrix(frm_i, 9) = "" Then
							match_cols_cnt = -1
						Else
							match_cols_cnt = UBound(match_cols_arr)
						End If
						match_vals_arr = Split(msfg2.TextMatrix(frm_i, 10), "`V`")
						If msfg2.TextMatrix(frm_i, 10) = "" Then
							match_vals_cnt = -1
						Else
							match_vals_cnt = UBound(match_vals_arr)
						End If
						key_matched = False
						' On first use the sums start as an empty array sized to the sum-column
						' list; afterwards the "`"-joined running totals are split back into the
						' array.
						If sum_cols_cnt <> -1 Then
							If Trim(msfg2.TextMatrix(frm_i, sum_col)) <> "" Then
								sum_str = msfg2.TextMatrix(frm_i, sum_col)
								sum_vals_arr = Split(sum_str, "`")
								If sum_str = "" Then
									sum_vals_cnt = -1
								Else
									sum_vals_cnt = UBound(sum_vals_arr)
								End If
							Else
								ReDim sum_vals_arr(sum_cols_cnt)
								sum_vals_cnt = UBound(sum_vals_arr)
							End If
						End If
						If Trim(msfg2.TextMatrix(frm_i, agg_col)) <> "" Then
							agg_str = msfg2.TextMatrix(frm_i, agg_col)
						End If
						If Trim(msfg2.TextMatrix(frm_i, io_col)) <> "" Then
							io_str = msfg2.TextMatrix(frm_i, io_col)
						End If
						If Trim(msfg2.TextMatrix(frm_i, nxtind_col)) <> "" Then
							nxtind_val = msfg2.TextMatrix(frm_i, nxtind_col)
						End If
						If Trim(msfg2.TextMatrix(frm_i, rows_col)) <> "" Then
							rows_str = Trim(msfg2.TextMatrix(frm_i, rows_col))
						End If
						type2_cols_arr = Split(msfg2.TextMatrix(frm_i, 11), "`V`")
						If msfg2.TextMatrix(frm_i, 11) = "" Then
							type2_cols_cnt = -1
						Else
							type2_cols_cnt = UBound(type2_cols_arr)
						End If
						type2_vals_arr = Split(msfg2.TextMatrix(frm_i, 12), "`V`")
						If msfg2.TextMatrix(frm_i, 12) = "" Then
							type2_vals_cnt = -1
						Else
							type2_vals_cnt = UBound(type2_vals_arr)
						End If
						' -1 means no TYPE2 match row has been recorded yet.
						match_row = -1
						If Trim(msfg2.TextMatrix(frm_i, match_row_col)) <> "" AndAlso Val(msfg2.TextMatrix(frm_i, match_row_col)) <> -1 Then
							match_row = CInt(Val(msfg2.TextMatrix(frm_i, match_row_col)))
						End If
						' Every key column must hold the same text as on the current row (trimmed,
						' case-insensitive), and a blank cell on the scanned row ends the check as
						' a mismatch. Entries at or beyond msfg1.Cols are ignored. With
						' use_saved_key, the comparison value comes from the saved key text via
						' getArgColVal, and the current row is compared using that same value
						' instead of its own blank cells.
						For key_i = LBound(key_cols_arr) To key_cols_cnt
							key_matched = False
							If Trim(key_cols_arr(key_i)) <> "" Then
								If CDbl(key_cols_arr(key_i)) < msfg1.Cols Then
									cur_val = ""
									row_val = ""
									If use_saved_key(frm_i) Then
										cur_val = getArgColVal(key_cols_arr(key_i), saved_key(frm_i))
										If row_i = filemodule.frow Then
											row_val = getArgColVal(key_cols_arr(key_i), saved_key(frm_i))
										Else
											row_val = msfg1.TextMatrix(row_i, CInt(key_cols_arr(key_i)))
										End If
									Else
										cur_val = msfg1.TextMatrix(filemodule.frow, CInt(key_cols_arr(key_i)))
										row_val = msfg1.TextMatrix(row_i, CInt(key_cols_arr(key_i)))
									End If
									If Trim(row_val) <> "" Then
										If UCase(Trim(row_val)) = UCase(Trim(cur_val)) Then
											key_matched = True
										Else
											key_matched = False
											Exit For
										End If
									Else
										key_matched = False
										Exit For
									End If
								End If
							End If
						Next
						' Match columns test the row against the fixed values in fields 9 and 10,
						' and every listed column must be non-blank and equal its value. A passing
						' row sets the yes flag and a failing one sets the no flag, so one formula
						' row can carry both flags. A failing row drops out of the group.
						If key_matched Then
							val_matched = False
							For key_i = LBound(match_cols_arr) To match_cols_cnt
								If Trim(match_cols_arr(key_i)) <> "" Then
									If CDbl(match_cols_arr(key_i)) < msfg1.Cols Then
										cur_val = ""
										row_val = ""
										cur_val = match_vals_arr(key_i)
										row_val = msfg1.TextMatrix(row_i, CInt(match_cols_arr(key_i)))
										If Trim(row_val) <> "" Then
											If UCase(Trim(row_val)) = UCase(Trim(cur_val)) Then
												val_matched = True
											Else
												val_matched = False
												Exit For
											End If
										Else
											val_matched = False
											Exit For
										End If
									End If
								End If
							Next
							If match_cols_cnt <> -1 Then
								If val_matched Then
									If UCase(Trim(msfg2.TextMatrix(frm_i, yes_col))) <> "TRUE" Then
										msfg2.TextMatrix(frm_i, yes_col) = "TRUE"
									End If
								Else
									If UCase(Trim(msfg2.TextMatrix(frm_i, no_col))) <> "TRUE" Then
										msfg2.TextMatrix(frm_i, no_col) = "TRUE"
									End If
								End If
								If Not val_matched Then
									key_matched = False
								End If
							End If
							' For TYPE2 rows that failed the value match, fields 11 and 12 supply
							' a second set of column/value pairs, and passing them brings the row
							' back into the group.
							If Not val_matched And UCase(Trim(msfg2.TextMatrix(frm_i, 0))) = "TYPE2" Then
								For key_i = LBound(type2_cols_arr) To type2_cols_cnt
									If Trim(type2_cols_arr(key_i)) <> "" Then
										If CDbl(type2_cols_arr(key_i)) < msfg1.Cols Then
											cur_val = ""
											row_val = ""
											cur_val = type2_vals_arr(key_i)
											row_val = msfg1.TextMatrix(row_i, CInt(type2_cols_arr(key_i)))
											If Trim(row_val) <> "" Then
												If UCase(Trim(row_val)) = UCase(Trim(cur_val)) Then
													key_matched = True
												Else
													key_matched = False
													Exit For
												End If
											Else
												key_matched = False
												Exit For
											End If
										End If
									End If
								Next
							End If
						End If
						' A key-matched row that failed the value match, or had no match columns,
						' joins the group list as "row|". A row that passed the value match is
						' kept as match_row instead, and the last such row wins.
						If key_matched Then
							If Not val_matched Then
								rows_str = rows_str & CStr(row_i) & "|"
							Else
								match_row = row_i
							End If
							' And binds tighter than Or here, so copies and sums run for every
							' non-TYPE2 row, but for TYPE2 rows only when the value match passed.
							If Not (UCase(Trim(msfg2.TextMatrix(frm_i, 0))) = "TYPE2") Or UCase(Trim(msfg2.TextMatrix(frm_i, 0))) = "TYPE2" And val_matched Then
								' Copy and IO values come only from the first contributing row,
								' because agg_str is non-empty afterwards. Each copied value
								' becomes "|col|`value`", with commas removed from numeric text.
								If Trim(agg_str) = "" Then
									If Not (use_saved_key(frm_i) And row_i = filemodule.frow) Then
										For col_i = LBound(copy_cols_arr) To copy_cols_cnt
											If Trim(copy_cols_arr(col_i)) <> "" Then
												If CDbl(copy_cols_arr(col_i)) < msfg1.Cols Then
													cell_val = ""
													cell_val = msfg1.TextMatrix(row_i, CInt(copy_cols_arr(col_i)))
													If IsNumeric(cell_val) Then
														cell_val = Replace(cell_val, ",", "")
													End If
													If Trim(agg_str) = "" Then
														agg_str = "|" & copy_cols_arr(col_i) & "|`" & cell_val & "`"
													Else
														agg_str = agg_str & "|" & copy_cols_arr(col_i) & "|`" & cell_val & "`"
													End If
												End If
											End If
										Next
										If Trim(msfg2.TextMatrix(frm_i, 7)) <> "" Then
											io_cols_arr = Split(Trim(msfg2.TextMatrix(frm_i, 7)), "`")
											If Trim(msfg2.TextMatrix(frm_i, 7)) = "" Then
												io_cols_cnt = -1
											Else
												io_cols_cnt = UBound(io_cols_arr)
											End If
											For col_i = LBound(io_cols_arr) To io_cols_cnt
												' IO columns must lie below msfg1.Cols - 1. When
												' IsIOCell returns False, the type is "I" if the
												' column appears in the row's comma list in column
												' 11, "O" if it appears in column 12, and otherwise
												' empty. Each entry becomes "|colIO|`type`".
												If Not (Trim(io_cols_arr(col_i)) = "") AndAlso CDbl(io_cols_arr(col_i)) < msfg1.Cols - 1 Then
													io_type = ""
													If IsIOCell(msfg1, row_i, CInt(Val(io_cols_arr(col_i))), io_type, "", "", "", "", "") = False Then
														If InStr(1, "," & Trim(msfg1.TextMatrix(row_i, 11)) & ",", "," & Trim(io_cols_arr(col_i)) & ",") > 0 Then
															io_type = "I"
														Else
															If InStr(1, "," & Trim(msfg1.TextMatrix(row_i, 12)) & ",", "," & Trim(io_cols_arr(col_i)) & ",") > 0 Then
																io_type = "O"
															End If
														End If
													End If
													io_str = Trim(io_str) & "|" & Trim(io_cols_arr(col_i)) & "IO|`" & Trim(io_type) & "`"
												End If
											Next
										End If
									End If
								End If
								' Sums leave out the current row while its saved key stands in,
								' because its own cells no longer carry that key. val_clear_coma
								' strips commas before Val adds the value.
								If Not (use_saved_key(frm_i) And row_i = filemodule.frow) Then
									For col_i = LBound(sum_cols_arr) To sum_cols_cnt
										If Trim(sum_cols_arr(col_i)) <> "" Then
											If CDbl(sum_cols_arr(col_i)) < msfg1.Cols Then
												sum_vals_arr(col_i) = CStr(Val(sum_vals_arr(col_i)) + Val(val_clear_coma(msfg1.TextMatrix(row_i, CInt(sum_cols_arr(col_i))))))
											End If
										End If
									Next
								End If
							End If
						Else
							' For a non-matching row, when this formula row's key changed and no
							' next-indicator has been found yet, a key is built from the scanned
							' row over the key columns that are non-blank on the current row. If
							' it equals the previous saved key, that row's column 8 becomes the
							' next-indicator for the former group.
							If Not (Trim(saved_key_prev(frm_i)) = "") And Trim(nxtind_val) = "" Then
								For key_i = LBound(key_cols_arr) To key_cols_cnt
									If Trim(msfg1.TextMatrix(filemodule.frow, CInt(key_cols_arr(key_i)))) <> "" Then
										key_str = key_str & "#" & key_cols_arr(key_i) & "$" & msfg1.TextMatrix(row_i, CInt(key_cols_arr(key_i))) & "|"
									Else
										Exit For
									End If
								Next
								If UCase(Trim(saved_key_prev(frm_i))) = UCase(Trim(key_str)) Then
									nxtind_val = msfg1.TextMatrix(row_i, 8)
								End If
							End If
						End If
						' Accumulators are written back only when non-empty and are then cleared,
						' so the next formula row starts from its own working columns.
						If Trim(agg_str) <> "" Then
							msfg2.TextMatrix(frm_i, agg_col) = Trim(agg_str)
							agg_str = ""
						End If
						If Trim(io_str) <> "" Then
							msfg2.TextMatrix(frm_i, io_col) = Trim(io_str)
							io_str = ""
						End If
						If Trim(nxtind_val) <> "" Then
							msfg2.TextMatrix(frm_i, nxtind_col) = Trim(nxtind_val)
							nxtind_val = ""
						End If
						If Trim(rows_str) <> "" Then
							msfg2.TextMatrix(frm_i, rows_col) = Trim(rows_str)
							rows_str = ""
						End If
						If sum_cols_cnt <> -1 Then
							For col_i = LBound(sum_vals_arr) To sum_vals_cnt
								If col_i = 0 Then
									sum_str = Trim(sum_vals_arr(col_i))
								Else
									sum_str = sum_str & "`" & Trim(sum_vals_arr(col_i))
								End If
							Next
							If Trim(sum_str) <> "" Then
								msfg2.TextMatrix(frm_i, sum_col) = sum_str
								sum_str = ""
							End If
						End If
						' match_row is stored even when it is -1, so the next grid row starts from
						' the remembered TYPE2 match.
						msfg2.TextMatrix(frm_i, match_row_col) = CStr(match_row)
					End If
				Next
			Else
				Exit For
			End If
		Next
		' In the write-back pass, only formula rows that are not skipped and collected copy or IO
		' text produce output.
		For frm_i = 0 To msfg2.Rows - 1
			put_col = msfg2.TextMatrix(frm_i, 1)
			If UCase(Trim(msfg2.TextMatrix(frm_i, skip_col))) <> "SKIP" Then
				agg_str = Trim(msfg2.TextMatrix(frm_i, agg_col))
				If Trim(agg_str) <> "" Then
					io_str = Trim(msfg2.TextMatrix(frm_i, io_col))
					nxtind_val = Trim(msfg2.TextMatrix(frm_i, nxtind_col))
					rows_str = Trim(msfg2.TextMatrix(frm_i, rows_col))
					key_cols_arr = Split(msfg2.TextMatrix(frm_i, 2), "`")
					If msfg2.TextMatrix(frm_i, 2) = "" Then
						key_cols_cnt = -1
					Else
						key_cols_cnt = UBound(key_cols_arr)
					End If
					copy_cols_arr = Split(msfg2.TextMatrix(frm_i, 3), "`")
					If msfg2.TextMatrix(frm_i, 3) = "" Then
						copy_cols_cnt = -1
					Else
						copy_cols_cnt = UBound(copy_cols_arr)
					End If
					sum_cols_arr = Split(msfg2.TextMatrix(frm_i, 4), "`")
					If msfg2.TextMatrix(frm_i, 4) = "" Then
						sum_cols_cnt = -1
					Else
						sum_cols_cnt = UBound(sum_cols_arr)
					End If
					io_in_cols_arr = Split(msfg2.TextMatrix(frm_i, 5), "`")
					If msfg2.TextMatrix(frm_i, 5) = "" Then
						io_in_cols_cnt = -1
					Else
						io_in_cols_cnt = UBound(io_in_cols_arr)
					End If
					msg_text = msfg2.TextMatrix(frm_i, 6)
					match_cols_arr = Split(msfg2.TextMatrix(frm_i, 9), "`V`")
					If msfg2.TextMatrix(frm_i, 9) = "" Then
						match_cols_cnt = -1
					Else
						match_cols_cnt = UBound(match_cols_arr)
					End If
					match_vals_arr = Split(msfg2.TextMatrix(frm_i, 10), "`V`")
					If msfg2.TextMatrix(frm_i, 10) = "" Then
						match_vals_cnt = -1
					Else
						match_vals_cnt = UBound(match_vals_arr)
					End If
					match_row = -1
					If Trim(msfg2.TextMatrix(frm_i, match_row_col)) <> "" AndAlso Val(msfg2.TextMatrix(frm_i, match_row_col)) <> -1 Then
						match_row = CInt(Val(msfg2.TextMatrix(frm_i, match_row_col)))
					End If
					' Sum totals are appended after the copied values as "|colS|`total`".
					If sum_cols_cnt <> -1 Then
						sum_str = msfg2.TextMatrix(frm_i, sum_col)
						sum_vals_arr = Split(sum_str, "`")
						If sum_str = "" Then
							sum_vals_cnt = -1
						Else
							sum_vals_cnt = UBound(sum_vals_arr)
						End If
					End If
					For col_i = LBound(sum_cols_arr) To sum_cols_cnt
						If Trim(sum_cols_arr(col_i)) <> "" Then
							' CStr of a large Double gives exponent notation, such as "1E+15", and
							' such text is handed to removeExponent.
							If InStr(1, sum_vals_arr(col_i), "E", CompareMethod.Text) > 0 Then
								sum_vals_arr(col_i) = removeExponent(sum_vals_arr(col_i))
							End If
							agg_str = agg_str & "|" & sum_cols_arr(col_i) & "S|`" & sum_vals_arr(col_i) & "`"
						End If
					Next
					If Trim(rows_str) <> "" Then
						' The trailing "|" left by the last append is dropped before splitting, so
						' "4|9|12|" gives rows 4, 9 and 12.
						rows_str = Mid(rows_str, 1, Len(rows_str) - 1)
						rows_arr = Split(rows_str, "|")
						If rows_str = "" Then
							rows_cnt = -1
						Else
							rows_cnt = UBound(rows_arr)
						End If
						' Each group row gets another group row's column 8 value as NXTIND,
						' passing over the current row. With rows 4, 9, 12 and current row 9, row
						' 4 takes row 12's value, row 9 takes row 4's, and row 12 (last, not
						' current) gets none. A single-row group gets none from this step.
						For col_i = LBound(rows_arr) To rows_cnt
							nxtind_str = ""
							If Trim(rows_arr(col_i)) <> "" Then
								If rows_cnt <> LBound(rows_arr) Then
									If col_i = rows_cnt Then
										If CDbl(rows_arr(col_i)) = filemodule.frow Then
											nxtind_str = "|NXTIND|`" & msfg1.TextMatrix(CInt(rows_arr(LBound(rows_arr))), 8) & "`"
										End If
									Else
										If CDbl(rows_arr(col_i)) = filemodule.frow Then
											If col_i = LBound(rows_arr) Then
												If col_i + 1 <= rows_cnt Then
													nxtind_str = "|NXTIND|`" & msfg1.TextMatrix(CInt(rows_arr(col_i + 1)), 8) & "`"
												End If
											Else
												nxtind_str = "|NXTIND|`" & msfg1.TextMatrix(CInt(rows_arr(LBound(rows_arr))), 8) & "`"
											End If
										Else
											If col_i + 1 <= rows_cnt Then
												If CDbl(rows_arr(col_i + 1)) <> filemodule.frow Then
													nxtind_str = "|NXTIND|`" & msfg1.TextMatrix(CInt(rows_arr(col_i + 1)), 8) & "`"
												Else
													If col_i + 2 <= rows_cnt Then
														nxtind_str = "|NXTIND|`" & msfg1.TextMatrix(CInt(rows_arr(col_i + 2)), 8) & "`"
													End If
												End If
											End If
										End If
									End If
								End If
								' When no neighbour supplied a value, the next-indicator found in
								' the former group is used instead.
								If Trim(nxtind_str) = "" And Not (Trim(nxtind_val) = "") Then
									nxtind_str = "|NXTIND|`" & nxtind_val & "`"
								End If
								pcm_str = ""
								' The marker is YES when some tested row passed and none failed
								' the value match, NO when any failed, and empty when no match
								' columns were tested.
								If UCase(Trim(msfg2.TextMatrix(frm_i, yes_col))) = "TRUE" And Not (UCase(Trim(msfg2.TextMatrix(frm_i, no_col))) = "TRUE") Then
									pcm_str = "$%PCM$%YES$%PCM$%"
								Else
									If UCase(Trim(msfg2.TextMatrix(frm_i, no_col))) = "TRUE" Then
										pcm_str = "$%PCM$%NO$%PCM$%"
									End If
								End If
								' TYPE2 rows fall back to the match row's column 8 for NXTIND and
								' carry no PCM marker. Other rows mark the first group row with
								' "1STRW" and set io_flag to "I" for it and "O" for the rest; the
								' IO-in calls below pass this flag on.
								If UCase(Trim(msfg2.TextMatrix(frm_i, 0))) = "TYPE2" Then
									If Trim(nxtind_str) = "" AndAlso match_row <> -1 Then
										nxtind_str = "|NXTIND|`" & Trim(msfg1.TextMatrix(match_row, 8)) & "`"
									End If
									msfg1.TextMatrix(CInt(rows_arr(col_i)), CInt(put_col)) = Trim(agg_str) & Trim(nxtind_str) & Trim(io_str) & "|"
								Else
									If col_i = LBound(rows_arr) Then
										msfg1.TextMatrix(CInt(rows_arr(col_i)), CInt(put_col)) = Trim(agg_str) & Trim(nxtind_str) & Trim(io_str) & "|1STRW|" & pcm_str
										io_flag = "I"
									Else
										msfg1.TextMatrix(CInt(rows_arr(col_i)), CInt(put_col)) = Trim(agg_str) & Trim(nxtind_str) & Trim(io_str) & "|" & pcm_str
										io_flag = "O"
									End If
								End If
								' A group row's own column 35 slot for this formula row is filled
								' only when it is missing or empty, so existing keys are not
								' overwritten here. An incomplete key stores nothing.
								row_space_val = getSpaceColSpecialStringValues(msfg1.TextMatrix(CInt(rows_arr(col_i)), 35), "PROCESSGSTFLEX", 0)
								saved_keys_arr = Split(row_space_val, "$%U$%")
								If row_space_val = "" Then
									saved_keys_cnt = -1
								Else
									saved_keys_cnt = UBound(saved_keys_arr)
								End If
								save_key = False
								If saved_keys_cnt = -1 Then
									save_key = True
								Else
									If saved_keys_cnt < frm_i Then
										save_key = True
									Else
										If Trim(saved_keys_arr(frm_i)) = "" Then
											save_key = True
										End If
									End If
								End If
								If save_key Then
									key_str = ""
									For key_i = LBound(key_cols_arr) To key_cols_cnt
										If Trim(msfg1.TextMatrix(CInt(rows_arr(col_i)), CInt(key_cols_arr(key_i)))) <> "" Then
											key_str = key_str & "#" & key_cols_arr(key_i) & "$" & msfg1.TextMatrix(CInt(rows_arr(col_i)), CInt(key_cols_arr(key_i))) & "|"
										Else
											key_str = ""
											Exit For
										End If
									Next
									If UCase(Trim(key_str)) <> "" Then
										new_space_val = ""
										For part_i = 0 To msfg2.Rows - 1
											part_val = ""
											If part_i = frm_i Then
												part_val = key_str
											Else
												If saved_keys_cnt <> -1 Then
													If Not saved_keys_cnt < part_i Then
														part_val = saved_keys_arr(part_i)
													End If
												End If
											End If
											If part_i = 0 Then
												new_space_val = part_val
											Else
												new_space_val = new_space_val & "$%U$%" & part_val
											End If
										Next
										msfg1.TextMatrix(CInt(rows_arr(col_i)), 35) = SetSpaceColSpecialStringValues(msfg1.TextMatrix(CInt(rows_arr(col_i)), 35), "PROCESSGSTFLEX", new_space_val, 0)
									End If
								End If
								' Only formula row 0 drives IO calls. AvoidIOProcessFormula is set
								' to 1 around each IO-in call and then restored to its earlier
								' value.
								If frm_i = 0 Then
									For key_i = LBound(io_in_cols_arr) To io_in_cols_cnt
										If Trim(io_in_cols_arr(key_i)) <> "" Then
											old_avoid_io = filemodule.AvoidIOProcessFormula
											filemodule.AvoidIOProcessFormula = 1
											GetOrPutStr(msfg1, "IO," & rows_arr(col_i) & "IN" & io_in_cols_arr(key_i) & "," & io_flag, True, True)
											filemodule.AvoidIOProcessFormula = old_avoid_io
										End If
									Next
									' IO-out columns from field 8 are sent with "O" for every
									' group row except the first.
									If Trim(msfg2.TextMatrix(frm_i, 8)) <> "" Then
										If rows_arr(LBound(rows_arr)) <> rows_arr(col_i) Then
											io_out_cols_arr = Split(Trim(msfg2.TextMatrix(frm_i, 8)), "`")
											If Trim(msfg2.TextMatrix(frm_i, 8)) = "" Then
												io_out_cols_cnt = -1
											Else
												io_out_cols_cnt = UBound(io_out_cols_arr)
											End If
											For io_out_i = LBound(io_out_cols_arr) To io_out_cols_cnt
												If Trim(io_out_cols_arr(io_out_i)) <> "" Then
													GetOrPutStr(msfg1, "IO," & rows_arr(col_i) & "IN" & io_out_cols_arr(io_out_i) & ",O", True, True)
												End If
											Next
										End If
									End If
								End If
							End If
						Next
						' The return value is formula row 0's put-column text on the current row
						' after writing. The message in field 6 is shown only when the current
						' row's key changed and it is now the first row of a group of two or more.
						' It must also not be relying on its saved key, and importall must not be
						' 8.
						If frm_i = 0 Then
							gstflex_new = msfg1.TextMatrix(filemodule.frow, CInt(put_col))
							If Trim(saved_key_prev(frm_i)) <> "" Then
								If filemodule.frow = CDbl(rows_arr(LBound(rows_arr))) And Not use_saved_key(frm_i) Then
									If rows_cnt > LBound(rows_arr) Then
										If filemodule.importall <> 8 Then
											MsgWelrezo(Trim(msg_text), "", "", "")
										End If
									End If
								End If
							End If
						End If
					End If
					pcm_str = ""
					' For TYPE2 with a recorded match row, that row's put column is overwritten
					' with only the PCM marker, which may be empty.
					If UCase(Trim(msfg2.TextMatrix(frm_i, 0))) = "TYPE2" Then
						If Val(CStr(match_row)) <> -1 Then
							If UCase(Trim(msfg2.TextMatrix(frm_i, yes_col))) = "TRUE" And Not (UCase(Trim(msfg2.TextMatrix(frm_i, no_col))) = "TRUE") Then
								pcm_str = "$%PCM$%YES$%PCM$%"
							Else
								If UCase(Trim(msfg2.TextMatrix(frm_i, no_col))) = "TRUE" Then
									pcm_str = "$%PCM$%NO$%PCM$%"
								End If
							End If
							msfg1.TextMatrix(match_row, CInt(put_col)) = pcm_str
						End If
					End If
				End If
			Else
				' A skipped row 0 returns the text already present in its put column; a
				' non-skipped row 0 that collected nothing returns "".
				If frm_i = 0 Then
					gstflex_new = msfg1.TextMatrix(filemodule.frow, CInt(put_col))
				End If
			End If
		Next
		frm_cols_arr = Nothing
		key_cols_arr = Nothing
		copy_cols_arr = Nothing
		sum_cols_arr = Nothing
		io_in_cols_arr = Nothing
		msfg2 = Nothing
		Exit Function
' The error is logged with the function name appended, and the function returns whatever it had
' assigned before the failure.
ErrHandler:
		msglog(Err.Description & Space(10) & "gstflex_new", False, True)
	End Function
End Module
