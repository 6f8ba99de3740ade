' Evaluates formula references against grid cells. It can sum one column over rows whose index
' code in column 8 matches a code, either directly or by position pattern in a source grid picked
' by name, optionally filtered by a "nature" row; it can also read one column of the current row.
' Each function parses its own code string with InStr and Mid: the index code runs from the second
' character up to a marker, and the column number is whatever follows. Source grids are found
' through "name+index" entries in column 17 from row 20 on and fetched from frmmain.MSFGsw. On
' error, msglog records the message and the function returns Nothing.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports wingridCAERPV1
Partial Module ModProcessFormula
	
	
	''' <summary>
	''' For code "#A1IN12", InStr finds "IN" at 4, so the index code is Mid(code, 2, 2) = "A1"; the
	''' first "N" is at 5, so the column is Val("12") = 12.
	''' </summary>
	Public Function get_SUM_from_Mult_index(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String, Optional ByRef frm1_grd_flag As Boolean = False) As String

		On Error GoTo errHandler


		Dim direction As String
		Dim Code_internal As String
		Dim clmNo As Integer
		Dim frow As String = ""
		Dim i As Integer
		Code_internal = ""
		' "IN" is tested before "UP" and "DN", so any code containing "IN" is read as IN. The
		' column is taken after the first N or P in the whole code, which may fall inside the
		' index code itself.
		If InStr(1, UCase(code), "IN") > 0 Then
			Code_internal = Trim(Mid(code, 2, InStr(1, UCase(code), "IN") - 2))
			direction = "IN"
			clmNo = Val(Trim(Mid(code, InStr(1, UCase(code), "N") + 1)))
		ElseIf InStr(1, UCase(code), "UP") > 0 Then 
			Code_internal = Trim(Mid(code, 2, InStr(1, UCase(code), "UP") - 2))
			direction = "UP"
			clmNo = Val(Trim(Mid(code, InStr(1, UCase(code), "P") + 1)))
		ElseIf InStr(1, UCase(code), "DN") > 0 Then 
			Code_internal = Trim(Mid(code, 2, InStr(1, UCase(code), "DN") - 2))
			direction = "DOWN"
			clmNo = Val(Trim(Mid(code, InStr(1, UCase(code), "N") + 1)))
		End If

        ' With the flag set, columns above 35 move down by 14, so column 40 reads column 26.
        If frm1_grd_flag = True Then
            If clmNo > 35 Then
                clmNo = clmNo - 14
            End If
        End If

		' Every matching row is added in, not just the first. frow is a String, so each step
		' converts through Val and back. With no match the result stays "", but matches that total
		' zero return "0".
		For i = 0 To msfg1.Rows - 1
			If Trim(Code_internal) = Trim(msfg1.TextMatrix(i, 8)) Then
				frow = Val(frow) + Val(val_clear_coma(msfg1.TextMatrix(i, clmNo)))
			End If
		Next 

		get_SUM_from_Mult_index = frow
		Exit Function

errHandler: 
		Call msglog(Err.Description & " get_SUM_from_Mult_index ", False, True)
	End Function

	''' <summary>
	''' Code is either "SOURCE,#codeINn" or just "#codeINn". Without a source name the current form
	''' index cur_frmArrayIndex is used.
	''' </summary>
	Private Function get_sum_index_each_source_sub(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
		On Error GoTo errHandler


		Dim Code_internal As String
		Dim srcIndx, clmNo As Integer
		Dim i As Integer
		Dim frm_Frm As Object
		Dim msfg_frm As AxwingridCAERPV1.Axwingrid
		frm_Frm = msfg1.FindForm
		Dim msfg1_frm As AxwingridCAERPV1.Axwingrid
		Dim rePos_int As Integer
		Dim refr_Part_lft_str, refr_Part_rht_str, src_str, str As String
		If InStr(1, code, ",") > 0 Then 
			src_str = UCase(Trim(Mid(code, 1, InStr(1, code, ",") - 1)))
			code = Mid(code, InStr(1, code, ",") + 1)
			srcIndx = 0
			' Source names sit in column 17 of the main grid, from row 20 on, as "NAME+index". The
			' first match wins, and CShort fails on a non-numeric index.
			For i = 20 To frmmain.msfg1.Rows - 1
				str = Trim(frmmain.msfg1.TextMatrix(i, 17))
				rePos_int = InStr(1, str, "+")
				If rePos_int > 0 Then
					If UCase(Trim(Mid(str, 1, rePos_int - 1))) = src_str Then
						srcIndx = CShort(Trim(Mid(str, rePos_int + 1)))
						Exit For
					End If
				End If
			Next 
			' If the name is not listed, it is still accepted when it equals the column-17 entry
			' of the selected main row and a current form index exists. Otherwise srcIndx stays 0
			' and nothing is summed.
			If srcIndx = 0 Then
				If cur_frmArrayIndex <> -1 Then
                    If UCase(Trim(frmmain.msfg1.TextMatrix(rowselmain, 17))) = src_str Then
						srcIndx = cur_frmArrayIndex
					End If
				End If
			End If
		Else
			srcIndx = cur_frmArrayIndex
		End If
		Dim slNo As Double
		slNo = 0
		If srcIndx > 0 Then
			' When the source is the form being worked on, the formula's own grid is used unless
			' it is the main MSFG1, which holds the list rather than data. In a child window, the
			' msfg1 grid of the caller's form is read instead.
			If cur_frmArrayIndex = srcIndx Then
				If UCase(getGridname(msfg1)) = "MSFG1" And UCase((msfg1.FindForm.Name)) = "FRMMAIN" Then
					msfg_frm = frmmain.MSFGsw(srcIndx)
				Else
					If inchildwindow = False Then
						msfg_frm = msfg1
					Else
						' frm_Frm is an Object, so this member access is late-bound and fails at
						' run time if the form has no msfg1.
						msfg1_frm = CType(frm_Frm.msfg1, AxwingridCAERPV1.Axwingrid)
						msfg_frm = msfg1_frm
					End If
				End If
			Else
				msfg_frm = frmmain.MSFGsw(srcIndx)
			End If
			' Unlike get_SUM_from_Mult_index, these InStr calls are case-sensitive, so "in" is not
			' recognised.
			Code_internal = Trim(Mid(code, 2, VB.InStr(1, code, "IN") - 2))
			clmNo = Val(Trim(Mid(code, VB.InStr(1, code, "N") + 1)))
			For i = 0 To msfg_frm.Rows - 1
				' The number after the last "\" in column 19 gives a position p. Characters p and
				' p+1 of the index code are ignored when comparing. For example, "AB01CD" with p =
				' 3 matches "AB99CD".
				If VB.InStr(1, msfg_frm.TextMatrix(i, 19), "\") > 0 Then
					rePos_int = Val(VB.Mid(msfg_frm.TextMatrix(i, 19), InStrRev(msfg_frm.TextMatrix(i, 19), "\") + 1))
					refr_Part_lft_str = VB.Mid(msfg_frm.TextMatrix(i, 8), 1, rePos_int - 1)
					refr_Part_rht_str = VB.Mid(msfg_frm.TextMatrix(i, 8), rePos_int + 2)
					If refr_Part_lft_str = VB.Mid(Code_internal, 1, rePos_int - 1) And refr_Part_rht_str = Mid(Code_internal, rePos_int + 2) Then
						If Trim(msfg_frm.TextMatrix(i, clmNo)) <> "" Then
							slNo = slNo + Val(VB.Replace(Trim(msfg_frm.TextMatrix(i, clmNo)), ",", ""))
						End If
					End If
				Else
					' A row without a "\" pattern whose column 0 has "+" ends the scan. Other rows
					' without a pattern are skipped.
					If VB.InStr(1, msfg_frm.TextMatrix(i, 0), "+") > 0 Then
						Exit For
					End If
				End If
			Next 
		End If


		' A total of zero, whether from no match or from cancelling values, comes back as "".
		If slNo <> 0 Then
			get_sum_index_each_source_sub = slNo

		Else
			get_sum_index_each_source_sub = ""
		End If
		Exit Function
errHandler: 
		Call msglog(Err.Description & Space(10) & "get_sum_index_each_source_sub", False, True)
	End Function

	''' <summary>
	''' Code must be "SOURCE,#sumCodeINn,NATURE,#natureCodeINm". Without its commas, Mid receives a
	''' negative length and the error handler runs.
	''' </summary>
	Private Function get_sum_nature_sub(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
		On Error GoTo errHandler

		Dim i As Integer
		Dim natureIndexCode, Code_internal As String
		Dim clmNo As Integer
		Dim refr_Part_lft_str, refr_Part_rht_str, src_str, str As String
		Dim srcIndx, clmNo_side As Integer
		Dim c_flag As Boolean
		Dim rePos_int As Integer
		src_str = UCase(Trim(Mid(code, 1, InStr(1, code, ",") - 1)))
		code = Mid(code, InStr(1, code, ",") + 1)
		srcIndx = 0
		' Unlike the previous function, the source list is searched in the grid passed in rather
		' than in frmmain.msfg1.
		For i = 20 To msfg1.Rows - 1
			str = Trim(msfg1.TextMatrix(i, 17))
			rePos_int = InStr(1, str, "+")
			If rePos_int > 0 Then
				If UCase(Trim(Mid(str, 1, rePos_int - 1))) = src_str Then
					srcIndx = CShort(Trim(Mid(str, rePos_int + 1)))
					Exit For
				End If
			End If
		Next 
		Dim slNo As Double
		slNo = 0
		If srcIndx > 0 Then
			str = Mid(code, 1, InStr(1, code, ",") - 1)
			code = Mid(code, InStr(1, code, ",") + 1)
			Code_internal = Trim(Mid(str, 2, InStr(1, str, "IN") - 2))
			clmNo_side = Val(Trim(Mid(str, InStr(1, str, "N") + 1)))
			Dim nature_srr As String
			nature_srr = UCase(Trim(Mid(code, 1, InStr(1, code, ",") - 1)))
			code = Mid(code, InStr(1, code, ",") + 1)
			natureIndexCode = Trim(Mid(code, 2, InStr(1, code, "IN") - 2))
			clmNo = Val(Trim(Mid(code, InStr(1, code, "N") + 1)))
			c_flag = False
			' The same "\" position pattern and "+" stop rule apply as in
			' get_sum_index_each_source_sub.
			For i = 0 To frmmain.MSFGsw(srcIndx).Rows - 1
                If InStr(1, frmmain.MSFGsw(srcIndx).TextMatrix(i, 19), "\") > 0 Then
                    rePos_int = Val(VB.Mid(frmmain.MSFGsw(srcIndx).TextMatrix(i, 19), InStrRev(frmmain.MSFGsw(srcIndx).TextMatrix(i, 19), "\") + 1))
					refr_Part_lft_str = VB.Mid(frmmain.MSFGsw(srcIndx).TextMatrix(i, 8), 1, rePos_int - 1)
					refr_Part_rht_str = VB.Mid(frmmain.MSFGsw(srcIndx).TextMatrix(i, 8), rePos_int + 2)
					' A row matching the nature code acts as a header. Its column m decides
					' whether c_flag is on, and that value carries over to the following rows
					' until the next nature row.
					If refr_Part_lft_str = VB.Mid(natureIndexCode, 1, rePos_int - 1) And refr_Part_rht_str = VB.Mid(natureIndexCode, rePos_int + 2) Then
                        If UCase(Trim(frmmain.MSFGsw(srcIndx).TextMatrix(i, clmNo))) = nature_srr Then
                            c_flag = True
                        Else
                            c_flag = False
                        End If
                    End If
                    ' The header row is checked before summing, so it can itself be added when it
                    ' also matches the sum code.
                    If c_flag = True Then
                        If refr_Part_lft_str = VB.Mid(Code_internal, 1, rePos_int - 1) And refr_Part_rht_str = Mid(Code_internal, rePos_int + 2) Then
                            If Trim(frmmain.MSFGsw(srcIndx).TextMatrix(i, clmNo_side)) <> "" Then
                                slNo = slNo + Val(VB.Replace(Trim(frmmain.MSFGsw(srcIndx).TextMatrix(i, clmNo_side)), ",", ""))
                            End If
                        End If
                    End If
                Else
                    If InStr(1, frmmain.MSFGsw(srcIndx).TextMatrix(i, 0), "+") > 0 Then
                        Exit For
                    End If
                End If
            Next
		End If
		If slNo <> 0 Then
			get_sum_nature_sub = slNo
		Else
			get_sum_nature_sub = ""
		End If
		Exit Function
errHandler: 
		Call msglog(Err.Description & Space(10) & "get_sum_nature_sub", False, True)
	End Function

	''' <summary>
	''' Markers in code: "!" keeps commas in the result, "~" sets notblank when the cell is
	''' non-empty, and "ß" reads through ModYrch.clintreturn. Each marker is removed before the
	''' column is parsed.
	''' </summary>
	Private Function get_value_at_Current_Col(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
		On Error GoTo errHandler
		Dim clmNo As Integer
		Dim frow As Integer
		Dim c_flag As Boolean
        Dim msfg_frm As AxwingridCAERPV1.Axwingrid = Nothing
        Dim flag_for_clintreturn As Byte
        ' checkblankflag is shared state and is reset on every call. notblank is only ever set
        ' here, never cleared.
        checkblankflag = False
		If InStr(1, code, "!") > 0 Then
            flag_for_clintreturn = 1
			code = Replace(code, "!", "")
        End If
        If InStr(1, code, "~") > 0 Then
            checkblankflag = True
			code = Replace(code, "~", "")
		End If
        If InStr(1, code, "ß") > 0 Then
            c_flag = True
            code = Replace(code, "ß", "")
        End If
        ' The last character is dropped before Val, so "12)" gives column 12.
        clmNo = Val(Mid(code, 1, Len(code) - 1))
        If ay_First_part < 2016 Then

        Else
            If c_flag = True Then
                If UCase(getGridname(msfg1)) = "MSFGFRM1B4YRCH" And UCase((msfg1.FindForm.Name)) = "MDIITAX" Then
                    If clmNo > 35 Then
                        clmNo = clmNo - 14
                    End If
                    msfg_frm = msfg1
                End If
            End If

        End If
        ' The row always comes from filemodule.frow; this local frow hides any other frow.
        frow = filemodule.frow
        Dim value_to_ret As String
        Dim cell_to_check As Boolean
        If c_flag = True Then
            ' Outside the MDIITAX year-change grid, msfg_frm is still Nothing when passed to
            ' clintreturn.
            value_to_ret = Trim(ModYrch.clintreturn(clmNo, frow, msfg_frm, ""))
        Else
            value_to_ret = Trim(msfg1.TextMatrix(frow, clmNo))
        End If
        If value_to_ret <> "" Then
            If checkblankflag = True Then
                notblank = True
            End If
            get_value_at_Current_Col = value_to_ret
        Else
            get_value_at_Current_Col = ""
        End If


        ' For years from 2016, commas are removed only from numeric values and from column 20. The
        ' exception is main-grid MSFG1 rows above 20, which keep their commas.
        If flag_for_clintreturn <> 1 Then
            If ay_First_part < 2016 Then
                cell_to_check = True
            Else
                If IsNumeric(get_value_at_Current_Col) Then
                    cell_to_check = True
                Else
                    If clmNo = 20 Then
                        cell_to_check = True
                        If UCase(msfg1.FindForm.Name) = "FRMMAIN" And UCase(getGridname(msfg1)) = "MSFG1" Then
                            If frow < 20 Then
                                cell_to_check = False
                            End If
                        End If
                    End If
                End If
            End If
            If cell_to_check Then
                get_value_at_Current_Col = Replace(get_value_at_Current_Col, ",", "")
            End If
        End If
        Exit Function
errHandler:
        Call msglog(Err.Description & Space(10) & " get_value_at_Current_Col ", False, True)
    End Function

    ''' <summary>
    ''' frow is not declared here, so it is not the local row read in get_value_at_Current_Col. Row
    ''' 0 yields "" rather than a reference.
    ''' </summary>
    Private Function get_value_at_Current_index(ByVal msfg1 As AxwingridCAERPV1.Axwingrid) As String
        On Error GoTo errHandler
        If frow > 0 Then
            Return "@" & Trim(msfg1.TextMatrix(frow, 8))
        Else
            Return ""
        End If


        Exit Function
errHandler:
        Call msglog(Err.Description & Space(10) & " get_value_at_Current_index ", False, True)
    End Function

End Module
