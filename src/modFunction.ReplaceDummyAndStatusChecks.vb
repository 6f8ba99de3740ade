' Moves data between temporary sub-window forms, the main grid and the database, and runs shared
' checks. replace_dummy_sw copies each temporary form's grid into the matching frmmain.MSFGsw
' grid. Unless told not to, it then pushes that grid into the main grid through subwindowtomain
' and reruns processformula, the same two steps subwindow_formula_process does for one sub-window.
' Processformula_calledproc holds the caller's name while processformula runs. Get_status_chr and
' are_empty read database records, and validate_yrch checks a year range against
' frmmain.txtname(2).
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Module modFunction
	''' <summary>
	''' For each form from 1 to dummyarrynum, scans main-grid rows from 20 for a column-17 text that
	''' contains "+" and equals the form's caption (trimmed, upper case). The number after "+" picks
	''' the sub-window grid, e.g. "SCH+3" gives MSFGsw(3). Errors are logged and set
	''' ErrWhileMinorVerConv to 1.
	''' </summary>
	Private Sub replace_dummy_sw(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef dummyfrm() As Object, ByRef dummyarrynum As Integer, Optional ByRef AvoidPF As Boolean = False, Optional ByRef ErrWhileMinorVerConv As Byte = 0)
		On Error GoTo err1
		Processformula_calledproc = "replace_dummy_sw"
		Dim i, xno As Integer
		Dim FrmCaption As String
		Dim rowcol_first, rowcol_sec, rowcol_th As Integer
		Dim rowcol_fill As String
		Dim return_val As String
		For xno = 1 To dummyarrynum
			FrmCaption = UCase(Trim(dummyfrm(xno).lblCaption.text))
			For rowcol_first = 20 To msfgMain.Rows - 1
				rowcol_fill = UCase(Trim(msfgMain.get_TextMatrix(rowcol_first, 17)))
				If InStr(1, rowcol_fill, "+") > 0 Then
					If rowcol_fill = FrmCaption Then
						i = Val(Trim(Mid(rowcol_fill, InStr(1, rowcol_fill, "+") + 1)))
						' Emptying the grid to zero rows and columns before resizing makes its
						' size match the source grid exactly.
						frmmain.MSFGsw(i).Clear()
						frmmain.MSFGsw(i).Rows = 0
						frmmain.MSFGsw(i).Cols = 0
						frmmain.MSFGsw(i).Rows = dummyfrm(xno).msfg1.rows
						frmmain.MSFGsw(i).Cols = dummyfrm(xno).msfg1.cols
						For rowcol_sec = 0 To dummyfrm(xno).msfg1.rows - 1
							For rowcol_th = 0 To dummyfrm(xno).msfg1.cols - 1
								frmmain.MSFGsw(i).set_TextMatrix(rowcol_sec, rowcol_th, dummyfrm(xno).msfg1.get_TextMatrix(rowcol_sec, rowcol_th))
							Next
						Next
						rowsel = rowcol_first
						' colsel is the text after the last comma in column 11, e.g. "2,5,7" gives
						' "7". With no comma, InStrRev returns 0 and the whole cell is used.
						colsel = Mid(msfgMain.get_TextMatrix(rowcol_first, 11), InStrRev(msfgMain.get_TextMatrix(rowcol_first, 11), ",") + 1)
						' With AvoidPF set, the sub-window grid is filled but the main grid is
						' neither updated nor recalculated.
						If AvoidPF = True Then
						Else

							return_val = subwindowtomain(msfgMain, frmmain.MSFGsw(i), rowsel, colsel, False, 0)
							rowsel = rowcol_first
							processformula(msfgMain, rowsel, False, False, False, False, False, False, "", 0)

						End If
						dummyfrm(xno).close()
						' Only the first matching row is used for each form. The form is closed,
						' and the scan moves on to the next form.
						Exit For
					End If
				End If
			Next
		Next
		Processformula_calledproc = ""
		Exit Sub
err1:
		SpecialErrorMsgLog(Err.Description, "replace_dummy_sw", "LSub=" & FrmCaption & ",Gsub=" & rowcol_fill, Nothing, True, True, False, False, -1)
		ErrWhileMinorVerConv = 1
	End Sub
	''' <summary>
	''' Matches the status on Display_status first, then on Actual_Status, and returns
	''' Actual_Status_Chr of the first record found. StatusExtraChr gets Listitem_Status_Chr when
	''' that is neither null nor blank, else "". If nothing matches, the result is "", and the miss
	''' is logged when ay_First_part is 2024 or more.
	''' </summary>
	Public Function Get_status_chr(ByVal givenstatus As String, Optional ByRef StatusExtraChr As String = "") As String
		Dim rschr As ADODB.Recordset
		Dim StrStatus As String
		Dim flgexit As Byte
		Get_status_chr = ""
		On Error GoTo ErrHandler
		rschr = New Recordset
		StrStatus = UCase(Trim(givenstatus))
		' flgexit stays 1 while the queries run. A failure then is logged and calls CloseTelvanix;
		' a later failure is only logged.
		flgexit = 1
		' Single quotes are doubled so the status fits inside the SQL string literal.
		rschr.Open("select * from status_chr where ucase(trim(Display_status))='" & Replace(UCase(Trim(StrStatus)), "'", "''") & "'", ConOthers, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
		If rschr.EOF = True Then
			rschr.Close()
			rschr.Open("select * from status_chr where ucase(trim(Actual_Status))='" & Replace(UCase(Trim(StrStatus)), "'", "''") & "'", ConOthers, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
		End If

		flgexit = 0

		If rschr.EOF = False And rschr.BOF = False Then
			Get_status_chr = rschr.Fields("Actual_Status_Chr").Value
			StatusExtraChr = ""
			If Not IsDBNull(rschr.Fields("Listitem_Status_Chr").Value) Then
				If Trim(rschr.Fields("Listitem_Status_Chr").Value) <> "" Then StatusExtraChr = rschr.Fields("Listitem_Status_Chr").Value
			End If
		Else
			If ay_First_part < 2024 Then
			Else
				SpecialErrorMsgLog("Get_status_chr2  If rschr.EOF = False And rschr.BOF = False Then   Else", "Get_status_chr2", "strStatus=" & StrStatus, Nothing, True, False, False, False, -1)
			End If
		End If
		rschr.Close()
		rschr = Nothing

		Exit Function
ErrHandler:
		If flgexit = 1 Then
			MsgLog(Err.Description & Space(10) & "Get_status_chr", False, True)
			CloseTelvanix(True, """" & curfile & """", True)
		Else
			SpecialErrorMsgLog(Err.Description & Space(10), "Get_status_chr1", "givenstatus=" & givenstatus & ",StatusExtraChr=" & StatusExtraChr & "", Nothing, True, False, False, False, -1)
		End If
		close_recordsetcommon(rschr, 0, 0, True)
	End Function
	''' <summary>
	''' columns is a backslash-delimited list such as "\A\B\". With chk_or 1, returns True as soon
	''' as any column is null, blank or "-". With chk_or 0, returns False at the first filled column
	''' and True if all are empty. At EOF it returns False.
	''' </summary>
	Public Function are_empty(ByRef rstnew As ADODB.Recordset, ByRef columns As String, Optional ByRef chk_or As Byte = 0, Optional ByRef ErrWhileMinorVerConv As Byte = 0, Optional ByRef from_vc As Boolean = False) As Boolean
		Dim bname As String
		Dim first_slsh, sec_slsh As Integer
		Dim timeCnt As Byte
		On Error GoTo ErrHandler

		If rstnew.EOF = True Then
			Exit Function
		End If

		Do Until columns = ""

			first_slsh = InStr(columns, "\")
			sec_slsh = InStr(first_slsh + 1, columns, "\")
			bname = Mid(columns, first_slsh + 1, sec_slsh - first_slsh - 1)
			If IsDBNull(rstnew.Fields(bname).Value) Then
				If chk_or = 1 Then
					are_empty = True
					Exit Function
				End If
			Else
				If Trim(rstnew.Fields(bname).Value) = "" Or Trim(rstnew.Fields(bname).Value) = "-" Then
					If chk_or = 1 Then
						are_empty = True
						Exit Function
					End If
				Else
					If chk_or = 0 Then
						Exit Function
					End If
				End If
			End If

			If sec_slsh = Len(columns) Then Exit Do
			' columns is ByRef, so the caller's string is consumed. "\A\B\" becomes "\B\"; when
			' the second backslash is the last character, the loop ends.
			columns = Mid(columns, sec_slsh)

		Loop
		If chk_or = 0 Then
			are_empty = True
		End If
		Exit Function
ErrHandler:
		' When called with from_vc and ay_First_part is 2018 or more, Resume retries the failing
		' line up to three times, one second apart, then sets ErrWhileMinorVerConv.
		If from_vc = True And ay_First_part >= 2018 Then
			If timeCnt < 3 Then
				timeCnt = timeCnt + 1
				Sleep(1000)
				Resume
			Else
				ErrWhileMinorVerConv = 1
				SpecialErrorMsgLog(Err.Description, "are_empty", "Cols:" & columns & "first_slsh:" & CStr(first_slsh) & "sec_slsh:" & CStr(sec_slsh) & "col_header:" & bname, Nothing, True, True, False, False, -1)
			End If
		Else
			MsgLog(Err.Description & Space(10) & "are_empty", False, True)
		End If
	End Function
	Public Sub subwindow_formula_process(ByRef ArrInd As Integer, ByRef row As Integer, ByRef col As Integer)
		Dim rtn_check As String
		On Error GoTo ErrHandler

		rowsel = row
		colsel = col
		rtn_check = subwindowtomain(frmmain.msfg1, frmmain.MSFGsw(ArrInd), rowsel, colsel, False, 0)
		' The caller name is set only around processformula and is cleared afterwards.
		Processformula_calledproc = "subwindow_formula_process"

		processformula(frmmain.msfg1, rowsel, False, False, False, False, False, False, "", 0)
		Processformula_calledproc = ""
		Exit Sub
ErrHandler:
		MsgLog(Err.Description & Space(10) & "subwindow_formula_process", False, True)
	End Sub

	''' <summary>
	''' Builds the expected range from the first four characters of txtname(2), e.g. "2023" gives
	''' "2022-2023", and returns True only if it equals the trimmed asyear. For importall 2 or 3, a
	''' mismatch writes the message and "1" to the current row of PyMassImprtGrd. Otherwise it shows
	''' message 717 or 1836, depending on GST_Software.
	''' </summary>
	Public Function validate_yrch(ByRef asyear As String) As Boolean
		Dim chkyr As String
		Dim MMess As String

		Dim pymassgrd As AxwingridCAERPV1.Axwingrid

		On Error GoTo ErrHandler

		chkyr = CStr(Val(Trim(Mid(frmmain.txtname(2).Text, 1, 4))) - 1)
		chkyr = chkyr & "-" & Trim(Mid(frmmain.txtname(2).Text, 1, 4))

		If chkyr = Trim(asyear) Then
			validate_yrch = True
			Exit Function
		End If

		If importall = 2 Or importall = 3 Then
			If GST_Software = 0 Then
				MMess = "The file is not of the A.Y. " & chkyr & ". Only files of A.Y." & chkyr & " can be Imported."
			Else
				MMess = "The file is not of the F.Y. " & chkyr & ". Only files of F.Y." & chkyr & " can be Imported."
			End If
			pymassgrd = frmmain.Controls("PyMassImprtGrd")
			pymassgrd.set_TextMatrix(pymassgrd.Row, 1, MMess)
			pymassgrd.set_TextMatrix(pymassgrd.Row, 2, "1")
		Else

			If GST_Software = 0 Then
				MsgWelrezo("717", "curasyr", chkyr, "")
			Else
				MsgWelrezo("1836", "curasyr", chkyr, "")
			End If

		End If

		Exit Function
ErrHandler:
		MsgLog(Err.Description & Space(10) & "validate_yrch", False, True)

	End Function
End Module
