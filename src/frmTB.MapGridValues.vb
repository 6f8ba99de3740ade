' Fills a mapping grid's value column from the rows of a trial balance grid, then checks the
' result before export. PrepareMapGridValues walks the trial balance rows and resolves each row's
' target index text to mapping grid rows through getIndexRow_frmMapGrd. It converts the debit and
' credit amounts with getActualValue, writes them into the mapping grid, and then hands the grid
' to ValidateMapValues. GetDesc_MapGrd supplies the row descriptions used in the error messages.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports TelvaNix.ModProcessFormula
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Returns True only when every carried row is mapped, no row flagged "Positive" receives a
	''' negative amount, validation passes and at least one carried row has a nonzero amount; every
	''' other exit, and any runtime error, leaves the Boolean default of False.
	''' </summary>
	Private Function PrepareMapGridValues(ByRef MapGrid As AxwingridCAERPV1.Axwingrid, ByRef TrialBalGrid As AxwingridCAERPV1.Axwingrid) As Boolean
		On Error GoTo LABEL_ERR
		
		Dim mapvalcol As Byte
		Dim cntTB As Integer
		Dim valColTB As Byte
		Dim grpcol As Byte
		Dim intTrim As Integer
		Dim strVal As String
		Dim strAmt As String
		Dim strInd As String
		Dim strInfo As String
		Dim nrm_txt_ind As Boolean
		
		' Row 1 of the mapping grid holds column positions rather than data: columns 17, 15 and 11
		' name the value column, the column passed to getActualValue and the group column.
		mapvalcol = MapGrid.get_TextMatrix(1, 17)
		valColTB = MapGrid.get_TextMatrix(1, 15)
		grpcol = MapGrid.get_TextMatrix(1, 11)
		' The value column is cleared first because the loop below appends to it or adds to it
		' instead of overwriting.
		Call clearGrdColValues(MapGrid, mapvalcol, 0)
		' Trial balance data starts at row 8.
		For cntTB = 8 To TrialBalGrid.Rows - 1
			
			If IsNormalIndex(Trim(TrialBalGrid.get_TextMatrix(cntTB, 11))) Then
				
				' Only rows flagged "N" in column 18 are carried, and index "9.4" is skipped even
				' when flagged.
				If UCase(Trim(TrialBalGrid.get_TextMatrix(cntTB, 18))) = "N" And TrialBalGrid.get_TextMatrix(cntTB, 11) <> "9.4" Then
					
					Dim valRow As Integer
					Dim debRow As Integer
					Dim strTBGrpIndx As String
					Dim strTBVal As String
					
					strTBVal = TrialBalGrid.get_TextMatrix(cntTB, 15)
					strTBGrpIndx = TrialBalGrid.get_TextMatrix(cntTB, 11)
					' This flag is never reset, so one carried row with a nonzero debit or credit
					' is enough to pass the check after the loop.
					If Val(TrialBalGrid.get_TextMatrix(cntTB, 8)) <> 0 Or Val(TrialBalGrid.get_TextMatrix(cntTB, 9)) <> 0 Then
						nrm_txt_ind = True
					End If
					' One unmapped row aborts the whole pass and opens the link and
					' unmapped-ledger views.
					If Not mapExist(cntTB, TrialBalGrid) Then
						Call MsgWelrezo("346", "", "", "")
						Call mnuITRLinksArray_Click(mnuITRLinksArray.Item(menu_index(mnuITRLinksArray, "VIEWITRLINKS")), New System.EventArgs())
						PrepareMapGridValues = False
						Call mnuUnmappedledgers_Click()
						Exit Function
					End If
					If IsNormalIndex(TrialBalGrid.get_TextMatrix(cntTB, 11)) Then
						
						' For "2.1 | 3.4", InStr returns 4, so the debit row is looked up for
						' "2.1" and the credit row for "3.4"; without the separator, both amounts
						' go to the same row.
						intTrim = InStr(1, strTBVal, " | ")
						If intTrim > 0 Then
							debRow = getIndexRow_frmMapGrd(Trim(Mid(strTBVal, 1, intTrim - 1)), MapGrid, 8)
							valRow = getIndexRow_frmMapGrd(Trim(Mid(strTBVal, intTrim + Len(" | "))), MapGrid, 8)
						Else
							valRow = getIndexRow_frmMapGrd(strTBVal, MapGrid, 8)
							debRow = valRow
						End If
						
						' Credit amounts in column 9 go to the credit target with indicator "C";
						' the debit block below does the same for column 8 with "D".
						If Val(TrialBalGrid.get_TextMatrix(cntTB, 9)) <> 0 Then
							strAmt = TrialBalGrid.get_TextMatrix(cntTB, 9)
							strInd = "C"
							strVal = MapGrid.get_TextMatrix(valRow, valColTB)
							strInfo = getActualValue(strAmt, strInd, strVal)
							' Groups beginning "F/" keep an itemised list instead of a total:
							' "LedgerA^^500" followed by a second entry becomes
							' "LedgerA^^500||LedgerB^^-200".
							If InStr(1, Trim(MapGrid.get_TextMatrix(valRow, grpcol)), "F/") = 1 Then
								Dim strvalue As String = "Positive"
								Dim argColVal As String
								argColVal = ModProcessFormula.getArgColVal(strvalue, MapGrid.get_TextMatrix(valRow, 30))
								If UCase(Trim(argColVal)) = "YES" Then
									If Val(strInfo) < 0 Then
										Dim argInputStr As String
										argInputStr = strInfo & "|" & GetDesc_MapGrd(valRow)
										Call MsgWelrezo("1331", "Amount|TBTo", argInputStr, "")
										' Leaving here returns False with the mapping grid only
										' partly filled.
										Exit Function
									End If
								End If
								If Trim(MapGrid.get_TextMatrix(valRow, mapvalcol)) <> "" Then
									MapGrid.set_TextMatrix((valRow), mapvalcol, MapGrid.get_TextMatrix(valRow, mapvalcol) + "||")
								End If
								MapGrid.set_TextMatrix((valRow), mapvalcol, MapGrid.get_TextMatrix(valRow, mapvalcol) + Trim(TrialBalGrid.get_TextMatrix(cntTB, 4)) + "^^" + strInfo)
							Else
								' Other rows are summed numerically; Val of an empty cell is 0, so
								' a first amount of 500 and then 200 give 700.
								MapGrid.set_TextMatrix(valRow, mapvalcol, Val(MapGrid.get_TextMatrix(valRow, mapvalcol)) + Val(strInfo))
							End If
						End If
						
						If Val(TrialBalGrid.get_TextMatrix(cntTB, 8)) <> 0 Then
							strAmt = TrialBalGrid.get_TextMatrix(cntTB, 8)
							strInd = "D"
							strVal = MapGrid.get_TextMatrix(debRow, valColTB)
							strInfo = getActualValue(strAmt, strInd, strVal)
							If InStr(1, Trim(MapGrid.get_TextMatrix(debRow, grpcol)), "F/") = 1 Then
								Dim strvalue As String = "Positive"
								Dim argColVal As String
								argColVal = ModProcessFormula.getArgColVal(strvalue, MapGrid.get_TextMatrix(debRow, 30))
								If UCase(Trim(argColVal)) = "YES" Then
									If Val(strInfo) < 0 Then
										Dim argInputStr As String
										argInputStr = strInfo & "|" & GetDesc_MapGrd(debRow)
										Call MsgWelrezo("1331", "Amount|TBTo", argInputStr, "")
										Exit Function
									End If
								End If
								If Trim(MapGrid.get_TextMatrix(debRow, mapvalcol)) <> "" Then
									MapGrid.set_TextMatrix((debRow), mapvalcol, MapGrid.get_TextMatrix(debRow, mapvalcol) + "||")
								End If
								MapGrid.set_TextMatrix(debRow, mapvalcol, MapGrid.get_TextMatrix(debRow, mapvalcol) + Trim(TrialBalGrid.get_TextMatrix(cntTB, 4)) + "^^" + strInfo)
								
							Else
								MapGrid.set_TextMatrix(debRow, mapvalcol, Val(MapGrid.get_TextMatrix(debRow, mapvalcol)) + Val(strInfo))
							End If
						End If
					End If
				End If
			End If
		Next 
		Dim valStr As String
		' The first non-empty message stops the export.
		valStr = ValidateMapValues(MapGrid, 15, mapvalcol, grpcol, 11)
		If valStr <> "" Then
			Call MsgBoxVb6(valStr, MsgBoxStyle.Information, ModFunction3.ProductTitle)
			MSFgTrialBal.Focus()
			PrepareMapGridValues = False
			Exit Function
		End If
		
		' When every carried row had zero amounts, message 348 is shown and the result stays
		' False.
		If nrm_txt_ind = False Then
			Call MsgWelrezo("348", "", "", "")
		Else
			PrepareMapGridValues = True
		End If
		Exit Function
LABEL_ERR: 
		Call msglog(Err.Description & Space(10) & "PrepareMapGridValues", False, True)
	End Function
	
	''' <summary>
	''' Given "A | B", returns the first two rows matching either part, in grid order, as "r1 | r2"
	''' ("r | " if only one matches, "" if none). Without the separator, it returns the first
	''' matching row number or -1. The by-reference tgt_index is trimmed to its left part.
	''' </summary>
	Private Function getIndexRow_frmMapGrd(ByRef tgt_index As String, ByRef mapGrd As AxwingridCAERPV1.Axwingrid, ByRef colnum As Byte) As Object
		On Error GoTo LABEL_ERR
		
		Dim cnt As Integer
		
		Dim tgt_index_split As String
		Dim intTrim As Integer
		Dim ret_val As String
		Dim ind_found As Boolean
		
		ret_val = ""
		intTrim = InStr(1, tgt_index, " | ")
		If intTrim > 0 Then
			tgt_index_split = Trim(Mid(tgt_index, intTrim + Len(" | ")))
			tgt_index = Trim(Mid(tgt_index, 1, intTrim - 1))
			For cnt = 0 To mapGrd.Rows - 1
				If Trim(tgt_index) = Trim(mapGrd.get_TextMatrix(cnt, colnum)) Then
					If ind_found Then
						ret_val = ret_val + CStr(cnt)
						Exit For
					Else
						ret_val = CStr(cnt) & " | "
						ind_found = True
					End If
				Else
					If Trim(tgt_index_split) = Trim(mapGrd.get_TextMatrix(cnt, colnum)) Then
						If ind_found Then
							ret_val = ret_val + CStr(cnt)
							Exit For
						Else
							ret_val = CStr(cnt) & " | "
							ind_found = True
						End If
					End If
				End If
			Next 
			getIndexRow_frmMapGrd = ret_val
		Else
			getIndexRow_frmMapGrd = -1
			' With no match, the -1 set above is what is returned.
			For cnt = 0 To mapGrd.Rows - 1
				If Trim(tgt_index) = Trim(mapGrd.get_TextMatrix(cnt, colnum)) Then
					getIndexRow_frmMapGrd = cnt
					Exit For
				End If
			Next 
		End If
		
		Exit Function
LABEL_ERR: 
		Call msglog(Err.Description & Space(10) & "getIndexRow_frmMapGrd", False, True)
	End Function
	
	''' <summary>
	''' Returns the message for the first row whose group cell is "Y" in any case and whose input
	''' and value cells are filled, if CheckMaxLength rejects its value; otherwise it returns "".
	''' </summary>
	Private Function ValidateMapValues(ByRef mapGrd As AxwingridCAERPV1.Axwingrid, ByRef ValidateCol As Byte, ByRef valuecol As Byte, ByRef GrpCol As Byte, ByRef mapInputCol As Object) As String
		On Error GoTo LABEL_ERR
		
		Dim cnt As Integer
		Dim valstr As String
		Dim strvalue As String
		Dim tgt_indx As String
		Dim IndVal As String
		ValidateMapValues = ""
		For cnt = 0 To mapGrd.Rows - 1
			If UCase(mapGrd.get_TextMatrix(cnt, GrpCol)) = "Y" And mapGrd.get_TextMatrix(cnt, mapInputCol) <> "" Then
				strvalue = mapGrd.get_TextMatrix(cnt, valuecol)
				IndVal = mapGrd.get_TextMatrix(cnt, ValidateCol)
				If strvalue <> "" Then
					valstr = CheckMaxLength(IndVal, strvalue, False)
					If valstr <> "" Then
						ValidateMapValues = "Export to ITR is aborted. You have linked Rs " & mapGrd.get_TextMatrix(cnt, valuecol) & " to '" & GetDesc_MapGrd(cnt) & "'. " & valstr & " Please correct the error."
						Exit Function
					End If
				End If
			End If
		Next 
		
		
		
		Exit Function
LABEL_ERR: 
		Call msglog(Err.Description & Space(10) & "ValidateMapValues", False, True)
		' An error yields "", which the caller treats as passing.
		ValidateMapValues = ""
	End Function
	
	''' <summary>
	''' Reads frmTBMap.MSFgTree, not a passed grid. It uses the column named in row 1, column 13,
	''' and falls back to the column named in row 1, column 7 when that cell is blank or "-".
	''' </summary>
	Public Function GetDesc_MapGrd(ByRef RowNo As Integer) As String
		On Error GoTo LABEL_ERR
		
		Dim CompCol As Byte
		CompCol = Val(frmTBMap.MSFgTree.get_TextMatrix(1, 13))
		If Trim(frmTBMap.MSFgTree.get_TextMatrix(RowNo, CompCol)) <> "" And Trim(frmTBMap.MSFgTree.get_TextMatrix(RowNo, CompCol)) <> "-" Then
			GetDesc_MapGrd = frmTBMap.MSFgTree.get_TextMatrix(RowNo, CompCol)
		Else
			GetDesc_MapGrd = frmTBMap.MSFgTree.get_TextMatrix(RowNo, frmTBMap.MSFgTree.get_TextMatrix(1, 7))
		End If
		
		Exit Function
LABEL_ERR: 
		Call msglog(Err.Description & Space(10) & "GetDesc_MapGrd", False, True)
	End Function
End Class
