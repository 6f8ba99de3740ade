' Evaluates each row's formula in the MDIItax.MSFGforms grid and writes the formatted results into
' extra columns of that same grid, while driving two progress indicators. Before the main loop it
' widens the grid and sorts the sheet named by the "STMoreChallansSheetName" constant, so that the
' rows with a positive value in its day column sit in one contiguous run. A group ID containing
' "S" fans a row out across several "shdataEntry" grids, and a group ID containing "R", or a
' "CURROW()" formula, gathers one value per matching sheet row. The can_pro flag allows a cancel
' between rows.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction2
	
	Public Function grid_values_formatting_STPaperReturn(ByRef ProgressBar1 As System.Windows.Forms.ProgressBar, Optional ByRef ServicesSelected As Integer = -1) As Boolean
		On Error GoTo ErrHandle
		Dim MoreChallanSheetName As String
		Dim colofday As Integer
		Dim str As String
		Dim row As Integer
		Dim value, groupID, Repeat As String
		Dim process_count, loop_index, cind, scolsel, sMulti, i_search_last_row As Integer
		Dim MoreChallanSheet As AxwingridCAERPV1.Axwingrid
		Dim hdr, ch_group As Boolean
		Dim extra, temp As String
		' Two columns are always added, plus one per selected service; the cancel path subtracts
		' exactly this amount again.
		MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols + 1
		MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols + 1
		
		If ServicesSelected <> -1 Then
			MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols + ServicesSelected
		End If
		frmReport.pbar_frm1.Item(1).Maximum = Int(MDIItax.MSFGforms.Rows / 3)
		frmReport.pbar_frm1.Item(1).Value = 1
		MoreChallanSheetName = Trim(GetGlobalConstantValue("STMoreChallansSheetName"))
		
		MoreChallanSheet = frmReport.Controls.Item(MoreChallanSheetName)
		
		colofday = getcolnum("2", MoreChallanSheet)
		' The sheet's cell (1,0) holds the first data row as a 1-based number, so it is converted
		' to a 0-based row index here.
		row = Val(MoreChallanSheet.TextMatrix(1, 0)) - 1
		
		With MoreChallanSheet
			If .Rows > row + 1 Then
				.Row = row
				.Col = colofday
				.RowSel = .Rows - 1
				.ColSel = colofday
				.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
			End If
		End With
		
		For loop_index = 0 To MDIItax.MSFGforms.Rows - 1
			System.Windows.Forms.Application.DoEvents()
			' The flag is checked after DoEvents, so a cancel raised from the UI is seen within
			' one row; returning here leaves the function result False.
			If can_pro = True Then
				MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols - 2 - CInt(IIf(ServicesSelected <> -1, ServicesSelected, 0))
				xml_err_view = 0
				can_pro = False
				Exit Function
			End If
			groupID = UCase(Trim(MDIItax.MSFGforms.TextMatrix(loop_index, 1)))
			' The outer bar moves one step per third of the rows; the label shows four percent per
			' step.
			If process_count >= Int(MDIItax.MSFGforms.Rows / 3) Then
				process_count = 0
				frmReport.pbar_frm1.Item(1).Maximum = Int(MDIItax.MSFGforms.Rows / 3)
				frmReport.pbar_frm1.Item(1).Value = 1
				ProgressBar1.Value = ProgressBar1.Value + 1
				frmReport.lblpercent.Text = CStr(ProgressBar1.Value * 4) & "%"
			End If
			If Trim(groupID) <> "" Then
				str = Trim(MDIItax.MSFGforms.TextMatrix(loop_index, 2))
				frow = 0
				
				sMulti = 0
				If InStr(1, groupID, "S") > 0 Then
					If ServicesSelected <> -1 Then
						sMulti = ServicesSelected
					End If
				End If
				If sMulti > 0 Then
					ch_group = True
				Else
					ch_group = False
					sMulti = 1
				End If
				' Column 6 records the last result column used, for example 9 when three services
				' fan out into columns 7 to 9.
				MDIItax.MSFGforms.TextMatrix(loop_index, 6) = 6 + sMulti
				For cind = 1 To sMulti
					Repeat = ""
					str = Trim(MDIItax.MSFGforms.TextMatrix(loop_index, 2))
					If ch_group = True Then
						If cind = 1 Then
							Repeat = "shdataEntry"
						Else
							Repeat = "shdataEntry" & CStr(cind)
						End If
						' Only the first placeholder is replaced, giving shdataEntry,
						' shdataEntry2, shdataEntry3 and so on.
						str = Replace(str, "[CURSHTGRD()]", Repeat, , , 1)
					End If
					If InStr(UCase(Trim(str)), "LB") > 0 Then get_col_for_label((MDIItax.MSFGforms), loop_index, (6 + cind), str)
					If InStr(1, str, "CURROW()") > 0 Or InStr(1, groupID, "R") > 0 Then
						temp = ""
						If MoreChallanSheet.Rows > row Then
							scolsel = 0
							' This collects values only from the first contiguous run of positive
							' day values, which the earlier sort makes contiguous. Each value is
							' joined with "^", and any result formatted as the "%%`EX`%%" marker
							' is left out.
							For i_search_last_row = row To MoreChallanSheet.Rows - 1
								If Val(MoreChallanSheet.TextMatrix(i_search_last_row, colofday)) > 0 Then
									extra = get_result_from_formula(MoreChallanSheet, replace(str, "[CURROW()]", CStr(i_search_last_row)))
									hdr = False
									extra = get_format_value(loop_index, extra, groupID, hdr)
									If extra <> "%%`EX`%%" Then
										temp = temp & extra & "^"
									End If
									scolsel = 1
								Else
									If scolsel = 1 Then
										Exit For
									End If
								End If
							Next i_search_last_row
						End If
						value = temp
					Else
						If Repeat <> "" Then
							value = get_result_from_formula(CType(frmReport.Controls(Repeat), AxwingridCAERPV1.Axwingrid), str)
							hdr = False
							value = get_format_value(loop_index, value, groupID, hdr)
						Else
							value = get_result_from_formula(frmmain.msfg1, str)
							hdr = False
							value = get_format_value(loop_index, value, groupID, hdr)
						End If
					End If
					MDIItax.MSFGforms.TextMatrix(loop_index, 6 + cind) = value
				Next cind
				
			End If
			process_count = process_count + 1
			If frmReport.pbar_frm1.Item(1).Value < frmReport.pbar_frm1.Item(1).Maximum Then
				frmReport.pbar_frm1.Item(1).Value = frmReport.pbar_frm1.Item(1).Value + 1
			End If
		Next loop_index
		grid_values_formatting_STPaperReturn = True
		Exit Function
' Errors are logged and the function returns False.
ErrHandle: 
		msglog(Err.Description & Space(10) & "grid_values_formatting_STPaperReturn")
	End Function
	
End Module
