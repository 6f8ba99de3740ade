' Helpers that read, merge and write grid cell text while formulas are evaluated.
' merge_category_strs_dictionary scans one block of rows and builds a "ß"-separated list of
' values. ListExistinDBChk checks the current row's list cell against list box items loaded from
' an open recordset. midstrextra and PutgivenValuetoGrid parse argument strings.
' subwindow_get_sum_cat_str picks a target grid from a category reference and hands the rest of
' the formula to get_sum_cat_str. Several routines temporarily overwrite the shared rowsel, colsel
' and frow and restore them on the normal exit path; errors are logged through msglog and the
' function returns its default value.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module ModProcessFormula
	
	''' <summary>
	''' Walks rows from rw while column 14 still equals findex and before Rows - 1. It appends each
	''' distinct primary value from target_col to strReturn, followed by "ß". A primary that
	''' reappears with a different SecondaryCol value is qualified with its first secondary, and the
	''' later pair is added at the end. Example with Separator "-" and rows A/x, A/y, B/z: the
	''' result is "A-xßBßA-yß". Returns True only when the scan completes, and False when the year
	''' gate blocks it or an error occurs.
	''' </summary>
	Private Function merge_category_strs_dictionary(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef strReturn As String, ByVal AvoidRowSel As Boolean, ByVal rw As Integer, ByVal flgMatchCheck As Boolean, ByVal MatchCol As String, ByVal MatchVal As String, ByVal target_col As String, ByVal Separator As String, ByVal SecondaryCol As String, ByVal findex As String) As Boolean
		
		On Error GoTo LocalErr
		Dim ipstr As String
		Dim ofstr As String
		Dim val_str As String
		Dim flgack As Boolean
		Dim dictprim As Collections.Generic.Dictionary(Of String, Byte)
		Dim dictseccat As Collections.Generic.Dictionary(Of String, String)
		Dim target_seccat As String
		
		
		ofstr = ""
		target_seccat = ""
		Dim ALLOW_DICT_MERGE As Integer
		ALLOW_DICT_MERGE = 0
		' Below this gate nothing is merged and strReturn is left untouched.
		If (ay_First_part >= 2023) OrElse (GST_Software = 1 AndAlso ay_First_part >= 2022) Then
			ALLOW_DICT_MERGE = 1
		End If
		If ALLOW_DICT_MERGE = 0 Then
			Exit Function
		End If
		dictprim = New Collections.Generic.Dictionary(Of String, Byte)
		dictseccat = New Collections.Generic.Dictionary(Of String, String)
		
		Do 
			flgack = True
			' The row currently selected can be excluded, and rows are skipped when their MatchCol
			' cell differs from MatchVal (trimmed, case-insensitive).
			If AvoidRowSel And rw = rowsel Then flgack = False
			If (flgMatchCheck = True) Then
				If (UCase(Trim(msfg1.get_TextMatrix(rw, Val(MatchCol)))) <> UCase(Trim(MatchVal))) Then
					flgack = False
				End If
			End If
			If flgack Then
				ipstr = Trim(msfg1.get_TextMatrix(rw, CInt(target_col)))
				If ipstr = "" Then
				Else
					val_str = ipstr & Separator & Trim(msfg1.get_TextMatrix(rw, CInt(SecondaryCol)))
					' Exact primary+secondary pairs seen before (case-insensitive) are ignored, so
					' duplicates add nothing.
					If dictprim.ContainsKey(UCase(val_str)) Then
					Else
						If dictseccat.TryGetValue(UCase(ipstr), target_seccat) Then
							
							ofstr = ofstr & val_str & "ß"
							' Prefixing "ß" lets the first entry match the "ß…ß" pattern too. The
							' qualified form replaces every occurrence of the bare primary, and
							' Mid then drops the added prefix.
							strReturn = Replace("ß" & strReturn, "ß" & ipstr & "ß", "ß" & ipstr & Separator & target_seccat & "ß", 1, -1, vbTextCompare)
							If Len(strReturn) > 0 Then strReturn = Mid(strReturn, 2)
						Else
							dictseccat.Add(UCase(ipstr), Trim(msfg1.get_TextMatrix(rw, CInt(SecondaryCol))))
							strReturn = strReturn & ipstr & "ß"
						End If
						dictprim.Add(UCase(val_str), 1)
					End If
					
				End If
			End If
			rw = rw + 1
			' The first row is processed before this test, so the caller must pass the first row
			' of the findex block.
			If rw >= (msfg1.Rows - 1) Then Exit Do
			If msfg1.get_TextMatrix(rw, 14) <> findex Then Exit Do
		Loop 
		
		
		If Trim(ofstr) <> "" Then strReturn = strReturn & ofstr
		merge_category_strs_dictionary = True
		
		dictprim = Nothing
		dictseccat = Nothing
		Exit Function
		
		
LocalErr: 
		msglog(CStr(Err.Description & Space(10) & "merge_category_strs_dictionary"), False, True)
		Exit Function
	End Function
	
	''' <summary>
	''' Returns "YES" when the key part of the current row's list cell matches an item's key, or
	''' when the cell is blank. Returns "NO" when no item matches. Returns "" when YearChangePro is
	''' 1, rssublist is closed, no list column applies, or an error occurs.
	''' </summary>
	Private Function ListExistinDBChk(ByRef msfg1 As AxwingridCAERPV1.Axwingrid) As String
		Dim fnd As Boolean
		Dim tempi As Integer
		Dim findxtemp As Integer
		Dim rowseltemp As Integer
		Dim colseltemp As Integer
		Dim clitem As String
		Dim arrnum As Integer
		ListExistinDBChk = ""
		'objective to ascertain whether the current value in the listbox record finding sufficient in db
		
		On Error GoTo LocalErr
		If YearChangePro = 1 Then Exit Function
		If rssublist.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Function
		Dim lstb1 As WinListBox
		colseltemp = colsel
		rowseltemp = rowsel
		findxtemp = frow
		arrnum = -1
		' Column 1 is used when column 11 holds "1". Column 3 replaces it when header cell 19 has
		' "F" and column 11 holds "3".
		If InStr(1, msfg1.get_TextMatrix(findxtemp, 11), "1") > 0 Then	'this is the condition available for any window
			arrnum = 1
		End If
		If InStr(1, msfg1.get_TextMatrix(0, 19), "F") > 0 Then	'this is the condition available for W1 and S1
			If InStr(1, msfg1.get_TextMatrix(findxtemp, 11), "3") > 0 Then arrnum = 3
		End If
		
		
		If arrnum <> -1 Then
			lstb1 = frmmain.lstsalaryitems
			
			Dim ipstr As String
			Dim ipstr2 As String
			ipstr2 = msfg1.get_TextMatrix(findxtemp, arrnum)
			If Trim(ipstr2) <> "" Then
				' The key is the text before ":", or else before a double space. An empty key
				' before a colon is kept as ":" so it can match items built the same way.
				If InStr(1, ipstr2, ":") > 0 Then
					ipstr = Trim(Mid(ipstr2, InStr(1, ipstr2, ":") + 1))
					ipstr2 = Trim(Mid(ipstr2, 1, InStr(1, ipstr2, ":") - 1))
					If ipstr2 = "" Then ipstr2 = ":"
				Else
					If InStr(1, ipstr2, Space(2)) > 0 Then
						ipstr = Trim(Mid(ipstr2, InStr(1, ipstr2, Space(2)) + 2))
						ipstr2 = Trim(Mid(ipstr2, 1, InStr(1, ipstr2, Space(2)) - 1))
					End If
				End If
				ipstr2 = UCase(ipstr2)
				' selectfromlist is called with rowsel/colsel pointing at this row and column. The
				' originals saved above are put back after the check.
				rowsel = frow
				colsel = arrnum
				selectfromlist(msfg1, "", lstb1, rssublist, rowsel, arrnum, True, False, False, False)
				For tempi = 0 To lstb1.Items.Count - 1
					clitem = Trim(lstb1.Items.Item(tempi))
					If InStr(1, clitem, ":") > 0 Then
						clitem = Trim(Mid(clitem, 1, InStr(1, clitem, ":") - 1))
						If clitem = "" Then clitem = ":"
					Else
						If InStr(1, clitem, Space(2)) > 0 Then
							clitem = Trim(Mid(clitem, 1, InStr(1, clitem, Space(2)) - 1))
						End If
					End If
					clitem = UCase(clitem)
					If ipstr2 = clitem Then
						fnd = True
						Exit For
					End If
				Next 
				
			Else
				fnd = True
			End If
			
			If fnd Then
				ListExistinDBChk = "YES"
			Else
				ListExistinDBChk = "NO"
			End If
		End If
		rowsel = rowseltemp
		colsel = colseltemp
		Exit Function
		
LocalErr: 
		msglog(CStr(Err.Description & Space(10) & "ListExistinDBChk"), False, True)
		Exit Function
	End Function
	''' <summary>
	''' Parses "name(text,,sop,,mval,,subchr,,i)" from the right. It skips to the mval-th sop in
	''' text, then returns the prefix from that sop through the i-th subchr after it. For
	''' "F(a-b-c;d;e,,-,,2,,;,,2)" the result is "-c;d;". Returns "" when there are fewer than i
	''' matches or sop is absent.
	''' </summary>
	Private Function midstrextra(ByVal ipstr As String) As String
		midstrextra = ""
		Dim subchr As String
		Dim j, i As Integer
		Dim sp As Integer
		Dim mchr As String
		
		
		
		On Error GoTo LocalErr
		sp = Len(",,")
		If ipstr = "" Then
			Exit Function
		Else
			' Drops everything up to the first "(" and the final character, assumed to be the
			' closing parenthesis.
			ipstr = Mid(ipstr, InStr(1, ipstr, "(") + 1)
			ipstr = Mid(ipstr, 1, Len(ipstr) - 1)
		End If
		j = 1
		i = Val(Mid(ipstr, InStrRev(ipstr, ",,") + sp))
		ipstr = Mid(ipstr, 1, InStrRev(ipstr, ",,") - 1)
		subchr = Trim(Mid(ipstr, InStrRev(ipstr, ",,") + sp))
		ipstr = Mid(ipstr, 1, InStrRev(ipstr, ",,") - 1)
		
		Dim mval As Integer
		Dim sop As String
		mval = Val(Mid(ipstr, InStrRev(ipstr, ",,") + sp))
		ipstr = Mid(ipstr, 1, InStrRev(ipstr, ",,") - 1)
		sop = Trim(Mid(ipstr, InStrRev(ipstr, ",,") + sp))
		ipstr = Mid(ipstr, 1, InStrRev(ipstr, ",,") - 1)
		
		mchr = Trim(ipstr)
		For j = 1 To mval - 1
			' Each skip advances one character past the start of sop, not its full length. When
			' sop is missing, InStr gives 0 and mchr stays unchanged.
			mchr = Mid(mchr, InStr(1, mchr, sop, vbTextCompare) + 1)
		Next 
		Dim rz As Integer
		rz = Len(sop)
		If InStr(1, mchr, sop, vbTextCompare) > 0 Then
			mchr = Mid(mchr, InStr(1, mchr, sop, vbTextCompare))
			For j = 1 To i
				If rz < Len(mchr) Then
					' rz starts at Len(sop), and each match moves it past the found subchr, so
					' later searches continue after earlier matches.
					If InStr(rz, mchr, subchr, vbTextCompare) > 0 Then
						rz = InStr(rz, mchr, subchr, vbTextCompare) + Len(subchr)
						If j = i Then
							midstrextra = Mid(mchr, 1, rz - 1)
							Exit Function
						End If
					End If
				End If
			Next 
		End If
		Exit Function
		
LocalErr: 
		msglog(CStr(Err.Description & Space(10) & "midstrextra"), False, True)
		Exit Function
	End Function
	
	
	
	''' <summary>
	''' code has the form "acc,col,itemname" plus one trailing character. The row is found by acc,
	''' and itemname is written into column col. For "X12,20,Salary)" the result is row X12, column
	''' 20, "Salary". Without a second comma, itemname stays "" and the cell is cleared. Commas
	''' after col remain part of itemname.
	''' </summary>
	Private Sub PutgivenValuetoGrid(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String)
		On Error GoTo LocalErr
		Dim acc, strval As String
		Dim itemname As String
		Dim col As Integer
		Dim prevval As String
		
		itemname = ""
		strval = Mid(code, 1, Len(code) - 1)
		acc = Mid(strval, 1, InStr(1, strval, ",") - 1)
		strval = Mid(strval, InStr(1, strval, ",") + 1)
		If InStr(1, strval, ",") > 0 Then
			col = Val(Mid(strval, 1, InStr(1, strval, ",") - 1))
			itemname = Mid(strval, InStr(1, strval, ",") + 1)
		Else
			col = Val(strval)
		End If
		' On this grid of MDIITAX, columns above 35 are shifted down by 14 before use.
		If UCase(getGridname(msfg1)) = "MSFGFRM1" And UCase(msfg1.FindForm.Name) = "MDIITAX" And col > 35 Then
			col = col - 14
		End If
		Dim currind As Integer
		currind = searchforindex(msfg1, acc, 0, 0, False, 0, "")
		prevval = msfg1.get_TextMatrix(currind, col)
		msfg1.set_TextMatrix(currind, col, itemname)
		If (prevval <> itemname) Then
			' Dependent processing runs only when column 20 actually changed value.
			If col = 20 Then
				value_changed_related_process(msfg1, itemname, prevval, currind)
			End If
		End If
		Exit Sub
LocalErr: 
		msglog(CStr(Err.Description & Space(10) & "PutgivenValuetoGrid"), False, True)
	End Sub
	
	
	''' <summary>
	''' The last argument of code is a category reference. It is removed, and the remaining formula
	''' plus ")" is evaluated on the grid that reference selects. A trailing "%%CH%%" argument is
	''' extracted as prevcatref first. "`OGRID`" and "`IM1`" markers are stripped and turned into
	''' flags.
	''' </summary>
	Private Function subwindow_get_sum_cat_str(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
		On Error GoTo LocalErr
		Dim catref As String
		Dim arrref As Integer
		Dim findex As Integer
		Dim IsUVPrefix As Boolean
		Dim IsUVRef As Boolean
		Dim isim1 As Boolean
		Dim i As Integer 'intermediate index
		Dim temp1 As String
		Dim prevcatref As String
		subwindow_get_sum_cat_str = ""
		Dim ogrid_entry As Boolean
		prevcatref = ""
		ogrid_entry = False
		If InStr(1, code, "`OGRID`", vbTextCompare) > 0 Then
			code = Replace(code, "`OGRID`", "", 1, -1, vbTextCompare)
			ogrid_entry = True
		End If
		If InStr(1, code, "%%CH%%", vbTextCompare) > 0 Then
			prevcatref = Mid(code, InStrRev(code, ",") + 1)
			' Assumes the marker starts the last argument. "F(a,b,%%CH%%Y)" gives prevcatref "Y",
			' and code becomes "F(a,b)", so catref becomes "b".
			prevcatref = Mid(prevcatref, InStr(1, prevcatref, "%%CH%%") + Len("%%CH%%"), InStr(1, prevcatref, ")") - Len("%%CH%%") - 1)
			code = Replace(code, ",%%CH%%" & prevcatref, "", 1, -1, vbTextCompare)
		End If
		i = InStrRev(code, ",")
		catref = Mid(code, i + 1)
		catref = Mid(catref, 1, Len(catref) - 1)
		temp1 = Mid(code, 1, i - 1) & ")"
		' "%n" gives the array number directly. With GST_Software 1, "@name" reads the number
		' after "+" in column 17 of that name's row in the main grid. Any other reference goes
		' through get_sub_window_arraynum.
		If Mid(catref, 1, 1) = "%" Then 'catalogue references
			arrref = Val(Mid(catref, 2))
		Else
			If Mid(catref, 1, 1) = "@" And GST_Software = 1 Then 'catalogue referenxe for sales summary
				IsUVPrefix = True
				catref = Mid(catref, 2)
				findex = searchforindex(frmmain.msfg1, catref, 0, 0, False, 0, "")
				If InStr(1, frmmain.msfg1.get_TextMatrix(findex, 17), "+") > 0 Then
					arrref = Val(Mid(frmmain.msfg1.get_TextMatrix(findex, 17), InStr(1, frmmain.msfg1.get_TextMatrix(findex, 17), "+") + 1))
				End If
				IsUVRef = True
			Else
				arrref = get_sub_window_arraynum(frmmain.msfg1, catref)
			End If
		End If
		If InStr(1, temp1, "`IM1`", vbTextCompare) > 0 Then
			temp1 = Replace(temp1, "`IM1`", "", 1, -1, vbTextCompare)
			isim1 = True
		End If
		If arrref <> 0 Then
			' A reference to the sub window now open is summed on that window's own grid, with the
			' flag False.
			If arrref = cur_frmArrayIndex Then
				If UCase(msfg1.FindForm.Name) = "FRMFBT" Then
					subwindow_get_sum_cat_str = get_sum_cat_str(frmfbt.msfg1, temp1, False, isim1, prevcatref)
				ElseIf Not (UCase(msfg1.FindForm.Name) = "FRMFORMS") And Not (UCase(msfg1.FindForm.Name) = "FRMFBT") And IsFormLoaded("frmSal1", "") Then
					subwindow_get_sum_cat_str = get_sum_cat_str(frmSal1.msfg1, temp1, False, isim1, prevcatref)
				End If
				Exit Function
			Else
				Dim templastrow As Integer
				templastrow = frow
				findex = InStr(1, temp1, "@")
				Dim alt_index As String
				alt_index = Trim(Mid(temp1, findex, InStr(findex, temp1, ",") - findex))
				' frow is temporarily set to the target grid's last row when the "@" argument
				' contains "UP", and to 0 otherwise. It is restored after the sum.
				If InStr(1, UCase(alt_index), "UP") > 0 Then
					If GSTRreturnGridLoaded = 1 And Not ogrid_entry And IsUVRef Then
						frow = MDIItax.MSFG_GST.Rows - 1
					Else
						frow = frmmain.MSFGsw(arrref).Rows - 1
					End If
				Else
					frow = 0
				End If
				If GSTRreturnGridLoaded = 1 And Not ogrid_entry And IsUVRef Then
					subwindow_get_sum_cat_str = get_sum_cat_str(MDIItax.MSFG_GST, temp1, True, isim1, prevcatref)
				Else
					subwindow_get_sum_cat_str = get_sum_cat_str(frmmain.MSFGsw(arrref), temp1, True, isim1, prevcatref)
				End If
				
				frow = templastrow
				Exit Function
			End If
		Else
			' With no array number, the sum runs only when catref equals column 8 (for an "@"
			' reference on rowselmain) or column 17 of the main grid's rowselmain row, and a sub
			' window index is set.
			If UCase(msfg1.FindForm.Name) = "FRMFBT" Then
				If IsUVPrefix And findex = rowselmain Then
					If UCase(Trim(frmmain.msfg1.get_TextMatrix(rowselmain, 8))) = UCase(Trim(catref)) And cur_frmArrayIndex <> -1 Then
						subwindow_get_sum_cat_str = get_sum_cat_str(frmfbt.msfg1, temp1, False, isim1, prevcatref)
						Exit Function
					End If
				Else
					If UCase(Trim(frmmain.msfg1.get_TextMatrix(rowselmain, 17))) = UCase(Trim(catref)) And cur_frmArrayIndex <> -1 Then
						subwindow_get_sum_cat_str = get_sum_cat_str(frmfbt.msfg1, temp1, False, isim1, prevcatref)
						Exit Function
					End If
				End If
				
			ElseIf IsFormLoaded("frmSal1", "") Then
				If UCase(Trim(frmmain.msfg1.get_TextMatrix(rowselmain, 17))) = UCase(Trim(catref)) And cur_frmArrayIndex <> -1 Then
					subwindow_get_sum_cat_str = get_sum_cat_str(frmSal1.msfg1, temp1, False, isim1, prevcatref)
					Exit Function
				End If
			End If
		End If
		Exit Function
LocalErr: 
		msglog(CStr(Err.Description & Space(10) & "subwindow_get_sum_cat_str"), False, True)
	End Function
	
End Module
