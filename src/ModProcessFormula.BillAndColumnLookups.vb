' Reads values for the formula engine from the bill grid, a bill-numbering table and the main
' form's check boxes, and rewrites formula codes. get_bil_col and get_Billinfo fetch cell values.
' get_col_for_label tags each LB reference with a column number. get_colnumber_for_colname maps a
' column name to a fixed grid column index. get_date_in_word reduces a date expression to one
' part, as digits or words. get_empchange_position turns a numbered label into a "grid
' column,index codes,count" string. Errors in each routine are logged through msglog, and the
' routine then returns whatever value it had set so far.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Partial Module ModProcessFormula
	
	Private Function get_bil_col(ByRef code As String) As String
		Dim col_str As String
		Dim str1 As String
		Dim tcol As Integer
		str1 = ""
		On Error GoTo ErrHandler
		' Takes the text from character 9 up to, but not including, the last character. For a
		' 12-character code "12345678ABC)", Mid(code, 9, 3) gives "ABC".
		col_str = UCase(Trim(Mid(code, 9, Len(code) - 9)))
		' Scans header row 0 for a case-insensitive match and reads that column's cell on
		' frmBill.oldrow. If no header matches, the function returns "".
		For tcol = 0 To frmBill.MSFGViewbill.Cols - 1
			If UCase(Trim(frmBill.MSFGViewbill.TextMatrix(0, tcol))) = col_str Then
				get_bil_col = val_clear_coma(frmBill.MSFGViewbill.TextMatrix(frmBill.oldrow, tcol))
				Exit Function
			End If
		Next tcol
		get_bil_col = str1
		Exit Function
ErrHandler: 
		msglog(Err.Description & Space(10) & "get_bil_col", False, True)
	End Function
	
	
	Function get_Billinfo(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
		On Error GoTo show_err
		' Delegates entirely to get_value_at_index with both flags False and an empty final
		' argument.
		get_Billinfo = get_value_at_index(msfg1, code, False, False, "")
exit_here: 
		Exit Function
show_err: 
		msglog(Err.Description & Space(10) & "get_Billinfo", False, True)
		GoTo exit_here
	End Function
	
	Private Function get_BillNo(Optional ByVal datestr As String = "") As String
		Dim rs As Recordset
		Dim str1 As String
		Dim fstr As String
		On Error GoTo send_err
		' Builds the table suffix from characters 3-4 and 8-9 of AssYear. For a value like
		' "2019-2020" the suffix is "1920".
		str1 = Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
		rs = New ADODB.Recordset
        ' From 2018 on, the whole table is numbered as one series. Earlier years are split at 1
        ' Jul 2017. With no date or a date on or after the split, the query covers rows on or
        ' after it; an earlier date covers rows before it. Null BillDate is treated as year 1, so
        ' such rows fall in the earlier set.
        If (ay_First_part >= 2018) Then
            rs.Open("select max(BillNo) from Bill" & str1, conBill, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Else
            If (Trim(datestr) = "") Then
                rs.Open("select max(BillNo) from [Bill" & str1 & "] where Format(iif(isnull([BillDate]),'01-jan-0001',[BillDate]),'yyyy-MM-dd') >= Format('01-Jul-2017','yyyy-MM-dd')", conBill, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Else
                If (CDate(datevalidity(datestr, 0, 0)) < CDate(datevalidity("01-07-2017", 0, 0))) Then
                    rs.Open("select max(BillNo) from [Bill" & str1 & "] where Format(iif(isnull([BillDate]),'01-jan-0001',[BillDate]),'yyyy-MM-dd') < Format('01-Jul-2017','yyyy-MM-dd')", conBill, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                Else
                    rs.Open("select max(BillNo) from [Bill" & str1 & "] where Format(iif(isnull([BillDate]),'01-jan-0001',[BillDate]),'yyyy-MM-dd') >= Format('01-Jul-2017','yyyy-MM-dd')", conBill, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                End If
            End If
        End If

		
		' The next number is the maximum plus one. An empty table or a null maximum starts the
		' series at 1.
		If Not rs.EOF Then
			If Not IsDBNull(rs.Fields(0).Value) Then
				get_BillNo = CStr(Val(rs.Fields(0).Value) + 1)
			Else
				get_BillNo = CStr(1)
			End If
		Else
			get_BillNo = CStr(1)
		End If
		rs.Close()
		rs = Nothing
		Exit Function
send_err: 
		msglog(Err.Description & Space(10) & "get_BillNo", False, True)
		' Closes the recordset opened before the failure; the function result stays empty.
		Call close_recordsetcommon(rs, 0, 0, True)
		
	End Function
	
	Public Function get_col_for_label(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rw As Integer, ByRef col As Integer, Optional ByRef code As String = "") As String
		Dim tlabel As String
		Dim i As Integer
		Dim j As Integer
		' The return value is always ""; the real output is the rewritten label, written back
		' through the grid or the ByRef code.
		get_col_for_label = ""
		On Error GoTo send_err
		If code = "" Then
			tlabel = msfg1.TextMatrix(rw, 2)
		Else
			tlabel = code
		End If
		' Counts the "LB" occurrences case-insensitively from the length lost when they are
		' removed, two characters each.
		i = (Len(tlabel) - Len(Replace(UCase(tlabel), "LB", ""))) / 2
		j = 1
		' The To bound is evaluated once at loop entry, so reusing i as the counter is harmless.
		' Each pass keeps everything up to the character after "LB", then inserts col and "|". For
		' "LB1+LB2" with col 5, the first pass gives "LB15|+LB2" and the second gives
		' "LB15|+LB25|".
		For i = 1 To i Step 1
			j = InStr(j, UCase(tlabel), "LB")
			tlabel = Mid(tlabel, 1, j + 2) & col & "|" & Mid(tlabel, j + 3)
			' Resumes the search just past the "LB" already handled, so the same occurrence is not
			' matched again.
			j = j + 2
		Next 
		If code = "" Then
			msfg1.TextMatrix(rw, 2) = tlabel
		Else
			code = tlabel
		End If
		Exit Function
send_err: 
		msglog(Err.Description & Space(10) & "get_col_for_label", False, True)
	End Function
	
	Public Function get_colnumber_for_colname(ByRef givcolname As String) As Byte
		On Error GoTo send_err
		' Matching ignores case. "SUBWINDOWFORMULAFLOW" and "OUTPUTVALIDATION" share column 16,
		' and "SUBTOMAIN" and "SUMMARY" share column 31. An unlisted name returns 0, the Byte
		' default.
		Select Case UCase(givcolname)
			Case "DISPLAY"
				get_colnumber_for_colname = 9
			Case "INDEX"
				get_colnumber_for_colname = 8
			Case "FIELDNAME"
				get_colnumber_for_colname = 1
			Case "FIELDTYPE"
				get_colnumber_for_colname = 10
			Case "INPUT"
				get_colnumber_for_colname = 11
			Case "OUTPUT"
				get_colnumber_for_colname = 12
			Case "FORMULA"
				get_colnumber_for_colname = 13
			Case "CATEGORY"
				get_colnumber_for_colname = 14
			Case "INPUTVALIDATION"
				get_colnumber_for_colname = 15
			Case "SUBWINDOWFORMULAFLOW", "OUTPUTVALIDATION"
				get_colnumber_for_colname = 16
			Case "SUBWINDOW"
				get_colnumber_for_colname = 17
			Case "FOLDFLAG"
				get_colnumber_for_colname = 18
			Case "CONDITION"
				get_colnumber_for_colname = 19
			Case "VALUE"
				get_colnumber_for_colname = 20
			Case "FORMULAFLOW"
				get_colnumber_for_colname = 21
			Case "ROWHIDE"
				get_colnumber_for_colname = 22
			Case "SHOWOUTPUT"
				get_colnumber_for_colname = 23
			Case "MESSAGES"
				get_colnumber_for_colname = 24
			Case "REPORTCOLUMNORDER"
				get_colnumber_for_colname = 25
			Case "UNDERLINE"
				get_colnumber_for_colname = 26
			Case "SPACE"
				get_colnumber_for_colname = 27
			Case "CHANGEDTEXT"
				get_colnumber_for_colname = 28
			Case "SUBINMAIN"
				get_colnumber_for_colname = 29
			Case "REPORTROWHIDE"
				get_colnumber_for_colname = 30
			Case "SUBTOMAIN", "SUMMARY"
				get_colnumber_for_colname = 31
		End Select
		Exit Function
send_err: 
		msglog(Err.Description & Space(10) & "get_colnumber_for_colname", False, True)
	End Function
	
	Private Function get_date_in_word(ByRef code As String, ByRef dmy As String) As String
		Dim i As Integer
		Dim j As Integer
		Dim tcode As String
		Dim str1 As Byte
		Dim s As Short
		Dim a1, a2, a3 As String
		get_date_in_word = ""
		On Error GoTo ErrHandler
		' Keeps the text between the first "(" and the last character. A leading W or N is then
		' stripped and sets the mode: 1 for W, 2 for N, and 0 for neither, which returns digits.
		tcode = Mid(code, InStr(1, code, "(") + 1, Len(code) - (1 + InStr(1, code, "(")))
		If InStr(1, tcode, "W", CompareMethod.Text) = 1 Then
			str1 = 1
			tcode = Mid(tcode, 2)
		ElseIf InStr(1, tcode, "N", CompareMethod.Text) = 1 Then 
			str1 = 2
			tcode = Mid(tcode, 2)
		End If
		If InStr(UCase(tcode), "CDT") > 0 Then
			' CDT is replaced with today's date before normalising. An empty datevalidity result
			' makes the function return "".
			tcode = Replace(UCase(tcode), "CDT", VB6.Format(Today, "dd-mmm-yyyy"))
		End If
		tcode = datevalidity(tcode, 0, 0)
		If tcode = "" Then
			Exit Function
		End If
		Select Case dmy
			Case "DATE"
				get_date_in_word = tcode
			Case "DAY"
				' The day is the part before the first hyphen. In mode 1 it is turned into words
				' through gettwo and get_grammatical_word.
				s = CShort(Mid(tcode, 1, InStr(1, tcode, "-") - 1))
				If str1 = 1 Then
					get_date_in_word = gettwo(s, -1)
					get_date_in_word = Replace(get_date_in_word, "-", " ")
					get_date_in_word = get_grammatical_word(Trim(get_date_in_word))
				Else
					get_date_in_word = CStr(s)
				End If
			Case "MONTH"
				tcode = Mid(tcode, InStr(1, tcode, "-") + 1)
				tcode = Mid(tcode, 1, InStr(1, tcode, "-") - 1)
				' Any nonzero mode, W or N, passes the month part to month_in_word along with that
				' mode.
				If str1 Then
					get_date_in_word = month_in_word(Trim(tcode), str1)
				Else
					get_date_in_word = tcode
				End If
			Case "YEAR"
				s = CShort(Mid(tcode, InStrRev(tcode, "-") + 1))
				If str1 = 1 Then
					' Splits the year into leading digits, the hundreds digit and the last two
					' digits, and passes each to gettwo with 2, 3 and -1. For 2024 the parts are
					' "2", "0" and "24".
					j = Len(CStr(s))
					a1 = gettwo(CInt(Val(Mid(CStr(s), 1, j - 3))), 2)
					a2 = gettwo(CInt(Val(Mid(CStr(s), j - 2, 1))), 3)
					a3 = gettwo(CInt(Val(Mid(CStr(s), j - 1))), -1)
					get_date_in_word = a1 & a2 & a3
				Else
					get_date_in_word = CStr(s)
				End If
		End Select
		' Hyphens are replaced with spaces in every result, including the plain DATE case.
		get_date_in_word = Replace(get_date_in_word, "-", " ")
		Exit Function
ErrHandler: 
		msglog(Err.Description & Space(10) & "get_day_in_word", False, True)
	End Function
	
	Function get_empchange_position(ByRef label As String, Optional ByRef form1flag As Boolean = False, Optional ByRef indexval As String = "") As String
		Dim change_Emp As Integer
		Dim numcode As String
		Dim indexcode As String
		Dim tlabel As String
		get_empchange_position = ""
		On Error GoTo send_err
		indexcode = ""
		tlabel = Trim(label)
		' Collects the run of digits right after the first "~". For "X~205abc" the digits are
		' "205"; no leading digits means an empty result.
		tlabel = Mid(tlabel, InStr(1, tlabel, "~") + 1)
		numcode = ""
		Do While Len(tlabel) > 0
			If IsNumeric(Mid(tlabel, 1, 1)) Then
				numcode = numcode & Mid(tlabel, 1, 1)
			Else
				Exit Do
			End If
			tlabel = Mid(tlabel, 2)
		Loop 
		
		If Not IsNumeric(numcode) Then
			Exit Function
		End If
		
		' Each range yields "grid column,index codes,count", with count 0 unless the matching
		' check box is ticked. Form2 handles 100-180, 200-280, 300-399, 500-549 and 550-599.
		' Labels outside every range return "" and leave indexval "".
		If Not form1flag Then
			'form2
			If CDbl(numcode) > 99 And CDbl(numcode) <= 180 Then
				indexcode = "1.01"
				If frmmain.ChkArray(0).CheckState = System.Windows.Forms.CheckState.Checked Then
					change_Emp = cntSalarycombo
				End If
				get_empchange_position = 6 & "," & indexcode & "," & change_Emp
			ElseIf CDbl(numcode) > 199 And CDbl(numcode) <= 280 Then 
				indexcode = "2.01#2.02"
				' The self-occupied count is 1 before 2020 and cntSelfOccupiedcombo from then on;
				' the let-out count is added on top. For label 205 in 2020 with counts 2 and 1,
				' the result is "6,2.01#2.02,3".
				If ay_First_part < 2020 Then
					If frmmain.ChkArray(1).CheckState = System.Windows.Forms.CheckState.Checked Then
						change_Emp = 1
					End If
				Else
					If frmmain.ChkArray(1).CheckState = System.Windows.Forms.CheckState.Checked Then
						change_Emp = cntSelfOccupiedcombo
					End If
				End If
				If (frmmain.ChkArray(2).CheckState = System.Windows.Forms.CheckState.Checked) Then
					change_Emp = change_Emp + cntLetoutcombo
				End If
				get_empchange_position = 6 & "," & indexcode & "," & change_Emp
			ElseIf CDbl(numcode) > 299 And CDbl(numcode) < 400 Then 
				indexcode = "3.01#3.02"
				If frmmain.ChkArray(4).CheckState = System.Windows.Forms.CheckState.Checked Then
					change_Emp = cntBusinesscombo
				End If
				get_empchange_position = 6 & "," & indexcode & "," & change_Emp
			ElseIf CDbl(numcode) > 499 And CDbl(numcode) < 600 Then 
				If CDbl(numcode) > 499 And CDbl(numcode) < 550 Then
					indexcode = "5.01"
					If frmmain.ChkArray(6).CheckState = System.Windows.Forms.CheckState.Checked Then
						change_Emp = cntLongtermcombo
					End If
				Else
					indexcode = "5.06"
					If frmmain.ChkArray(7).CheckState = System.Windows.Forms.CheckState.Checked Then
						change_Emp = cntShorttermcombo
					End If
				End If
				get_empchange_position = 9 & "," & indexcode & "," & change_Emp
			End If
		Else
			'form1
			
			If CDbl(numcode) > 1199 And CDbl(numcode) <= 1280 Then
                ' Form1 ranges are 1200-1280, 1300-1399, 1400-1499 and 75-150. The first range
                ' uses only "2.02" when the current form name is FORM1.
                If UCase(frmforms_form_name) = "FORM1" Then
                    indexcode = "2.02"
                Else
                    indexcode = "2.01#2.02"
                End If

                If ay_First_part < 2020 Then
                    If frmmain.ChkArray(1).CheckState = System.Windows.Forms.CheckState.Checked Then
                        change_Emp = 1
                    End If
                Else
                    If frmmain.ChkArray(1).CheckState = System.Windows.Forms.CheckState.Checked Then
                        change_Emp = cntSelfOccupiedcombo
                    End If
                End If

                If (frmmain.ChkArray(2).CheckState = System.Windows.Forms.CheckState.Checked) Then
                    change_Emp = change_Emp + cntLetoutcombo
                End If
                get_empchange_position = 6 & "," & indexcode & "," & change_Emp
            ElseIf CDbl(numcode) > 1299 And CDbl(numcode) < 1400 Then 
				indexcode = "5.06"
				If frmmain.ChkArray(7).CheckState = System.Windows.Forms.CheckState.Checked Then
					change_Emp = cntShorttermcombo
				End If
				get_empchange_position = 9 & "," & indexcode & "," & change_Emp
			ElseIf CDbl(numcode) > 1399 And CDbl(numcode) < 1500 Then 
				indexcode = "5.01"
				If frmmain.ChkArray(6).CheckState = System.Windows.Forms.CheckState.Checked Then
					change_Emp = cntLongtermcombo
				End If
				get_empchange_position = 9 & "," & indexcode & "," & change_Emp
            ElseIf CDbl(numcode) >= 75 And CDbl(numcode) <= 150 Then
					indexcode = "1.01"
					If frmmain.ChkArray(0).CheckState = System.Windows.Forms.CheckState.Checked Then
                    change_Emp = cntSalarycombo
                End If
                get_empchange_position = 6 & "," & indexcode & "," & change_Emp
            End If
		End If
		' indexval receives the index codes even when no range matched, in which case it is "".
		indexval = indexcode
		Exit Function
		
send_err: 
		msglog(Err.Description & Space(10) & "get_empchange_position", False, True)
	End Function
End Module
