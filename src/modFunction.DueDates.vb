' Fills the main form's due-date list from four grid rows, picks the entry that matches the stored
' due-date label, and writes the chosen date and label back to the grid. When a file is opened
' under the right conditions, date settings for its assessment year and status are first read from
' the date_setting table and pushed into the grid. Module-level state links these routines and the
' form: islocked, duechange, fResStatus, rowsel/colsel and Processformula_calledproc. A private
' helper renumbers the trailing numbers in column 16 across a block of rows that share one column
' 14 value.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Partial Module modFunction

#Region "Code Snippet for duedatestolist"

	''' <summary>
	''' Each list item is built as the column 27 date passed through datevalidity, then a space,
	''' then the column 28 label. datevalidity is tried with mode 0 and then with mode 1 if the
	''' result is blank. Rows are located by their index keys in column 2.
	''' </summary>
	Public Sub duedatestolist(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef procFormulaReqd As Boolean, ByRef isopen As Boolean, Optional ByVal aychange As Boolean = False, Optional ByRef fromUnlock As Boolean = False, Optional ByRef is_duedate_changed As Boolean = False)
		On Error GoTo ErrHandler

		Dim rw As Integer
		Dim i As Integer
		Dim times As Integer
		Dim duedatefound As Boolean
		Dim duedate1 As String
		Dim duedate2 As String = ""
		Dim duedate3 As String = ""

		' duechange is set here ahead of the unlock check. When fromUnlock is True, the sub
		' returns after the settings import unless duechange has been cleared in the meantime.
		duechange = True

		If isopen Then
			' Old date settings are imported only when all of these hold: no export is running,
			' importall is neither 5 nor 8, the file is unlocked or main-grid cell (5,19)
			' evaluates to zero, main-grid cell (1,28) holds neither current-file marker, and the
			' assessment year is neither 2020 nor 2021.
			If ExportDataToTDS = 0 And importall <> 5 And importall <> 8 Then
				If (Not islocked Or Val(Trim(frmmain.msfg1.TextMatrix(5, 19))) = 0) Then
					If UCase(Trim(frmmain.msfg1.TextMatrix(1, 28))) <> "DUEDATE_CURFILE" And UCase(Trim(frmmain.msfg1.TextMatrix(1, 28))) <> "DUEDT_CURFLE_FRML" Then
						If (ay_First_part <> 2020) And (ay_First_part <> 2021) Then
							check_old_file_date_settings(msfg1, isopen, procFormulaReqd)
						End If
					End If
				End If
			End If
			If fromUnlock = True And duechange = True Then
				Exit Sub
			End If
		End If
		' These controls stay disabled while the list is rebuilt. They are enabled again at the
		' end or in the error handler.
		If Not islocked Then
			frmmain.frastatusdetails.Enabled = False
			frmmain.txtname(4).Enabled = False
		End If

		Dim strDueDate As String
		rw = searchforindex(msfg1, "0.12.00.00.00.00", 0, 2, False, 0, "")

		If Trim(msfg1.TextMatrix(rw, 28)) = "-" Then
			msfg1.TextMatrix(rw, 28) = " "
		End If

		strDueDate = datevalidity(Trim(msfg1.TextMatrix(rw, 27)), 0, 0)
		If Trim(strDueDate) = "" Then
			strDueDate = datevalidity(Trim(msfg1.TextMatrix(rw, 27)), 1, 0)
		End If

		frmmain.lstDuedate.Items.Clear()
		fResStatus = True
		frmmain.lstDuedate.ResetText()
		fResStatus = False
		' The 0.12 row is always added, so the list is never empty. Rows 0.13 to 0.15 are added
		' only when their date is not "-".
		frmmain.lstDuedate.Items.Add(strDueDate & " " & Trim(msfg1.TextMatrix(rw, 28)))

		rw = searchforindex(msfg1, "0.13.00.00.00.00", 0, 2, False, 0, "")

		' The labels are captured before any "-" is blanked in the grid, so a "-" label survives
		' here and is ignored by the matching below.
		duedate1 = Trim(msfg1.TextMatrix(rw, 28))
		If Trim(msfg1.TextMatrix(rw, 27)) <> "-" Then
			If Trim(msfg1.TextMatrix(rw, 28)) = "-" Then
				msfg1.TextMatrix(rw, 28) = " "
			End If
			strDueDate = datevalidity(Trim(msfg1.TextMatrix(rw, 27)), 0, 0)
			If Trim(strDueDate) = "" Then
				strDueDate = datevalidity(Trim(msfg1.TextMatrix(rw, 27)), 1, 0)
			End If
			frmmain.lstDuedate.Items.Add(strDueDate & " " & Trim(msfg1.TextMatrix(rw, 28)))
		End If

		rw = searchforindex(msfg1, "0.14.00.00.00.00", 0, 2, False, 0, "")
		duedate2 = Trim(msfg1.TextMatrix(rw, 28))
		If Trim(msfg1.TextMatrix(rw, 27)) <> "-" Then
			If Trim(msfg1.TextMatrix(rw, 28)) = "-" Then
				msfg1.TextMatrix(rw, 28) = " "
			End If
			strDueDate = datevalidity(Trim(msfg1.TextMatrix(rw, 27)), 0, 0)
			If Trim(strDueDate) = "" Then
				strDueDate = datevalidity(Trim(msfg1.TextMatrix(rw, 27)), 1, 0)
			End If
			frmmain.lstDuedate.Items.Add(strDueDate & " " & Trim(msfg1.TextMatrix(rw, 28)))
		End If

		rw = searchforindex(msfg1, "0.15.00.00.00.00", 0, 2, False, 0, "")
		duedate3 = Trim(msfg1.TextMatrix(rw, 28))
		If Trim(msfg1.TextMatrix(rw, 27)) <> "-" Then
			If Trim(msfg1.TextMatrix(rw, 28)) = "-" Then
				msfg1.TextMatrix(rw, 28) = " "
			End If
			strDueDate = datevalidity(Trim(msfg1.TextMatrix(rw, 27)), 0, 0)
			If Trim(strDueDate) = "" Then
				strDueDate = datevalidity(Trim(msfg1.TextMatrix(rw, 27)), 1, 0)
			End If
			frmmain.lstDuedate.Items.Add(strDueDate & " " & Trim(msfg1.TextMatrix(rw, 28)))
		End If

		' Row 0.18 holds the current choice: the date in column 16 and the label in column 17.
		' Matching is a case-insensitive substring test, and later rows override earlier ones. For
		' example, with column 17 "Audit due", duedate1 "Audit" and duedate2 "Audit due", both
		' match and duedate1 ends as "Audit due".
		rw = searchforindex(msfg1, "0.18.00.00.00.00", 0, 2, False, 0, "")
		If Trim(msfg1.TextMatrix(rw, 16)) <> "-" Then
			If duedate1 <> "" And duedate1 <> "-" Then
				If InStr(1, Trim(msfg1.TextMatrix(rw, 17)), duedate1, CompareMethod.Text) = 0 Then
					duedate1 = ""
				End If
			End If
			If duedate2 <> "" And duedate2 <> "-" Then
				If InStr(1, Trim(msfg1.TextMatrix(rw, 17)), duedate2, CompareMethod.Text) > 0 Then
					duedate1 = duedate2
				End If
			End If
			If duedate3 <> "" And duedate3 <> "-" Then
				If InStr(1, Trim(msfg1.TextMatrix(rw, 17)), duedate3, CompareMethod.Text) > 0 Then
					duedate1 = duedate3
				End If
			End If
			duedatefound = True
		Else
			' When column 16 is "-", the column 17 text is used as the search label only during an
			' assessment-year change.
			If aychange = True Then
				If Trim(msfg1.TextMatrix(rw, 17)) <> "-" And Trim(msfg1.TextMatrix(rw, 17)) <> "" Then
					duedate1 = Trim(msfg1.TextMatrix(rw, 17))
					duedatefound = True
				End If
			End If
		End If

		If duedatefound = True Then
			times = 0
			If duedate1 <> "" And duedate1 <> "-" Then
				' times is the first list item containing the label. It stays 0, the 0.12 entry,
				' when the label is blank or not found.
				For i = 0 To frmmain.lstDuedate.Items.Count - 1
					If InStr(1, frmmain.lstDuedate.Items(i), duedate1, CompareMethod.Text) > 0 Then
						times = i
						Exit For
					End If
				Next 'i
			End If

			If isopen = False Then fResStatus = True
			If frmmain.lstDuedate.Items.Count > 0 Then frmmain.lstDuedate.Text = frmmain.lstDuedate.Items(times)

			fResStatus = False
			' Items are built as date, space, label, so the text before the first space is the
			' date and the rest is the label.
			If UCase(Trim(frmmain.msfg1.TextMatrix(rw, 16))) <> UCase(Trim(Mid(frmmain.lstDuedate.Text, 1, InStr(1, frmmain.lstDuedate.Text, " ") - 1))) Then
				is_duedate_changed = True
			End If
			frmmain.msfg1.TextMatrix(rw, 16) = Trim(Mid(frmmain.lstDuedate.Text, 1, InStr(1, frmmain.lstDuedate.Text, " ") - 1))
			frmmain.msfg1.TextMatrix(rw, 17) = Trim(Mid(frmmain.lstDuedate.Text, InStr(1, frmmain.lstDuedate.Text, " ") + 1))

			' Only on file open are the formulas of the dependent subform reprocessed.
			If isopen = True Then
				duedate_related_process_fromula(frmmain.msfg1, avoidmain:=False)
			End If

		End If

		If Not islocked Then
			frmmain.Frame3.Visible = True
			frmmain.lstDuedate.Visible = True
			frmmain.txtname(4).Enabled = True
			frmmain.frastatusdetails.Enabled = True
		End If

		' procFormulaReqd is set True by check_old_file_date_settings after a complete pass.
		' Processformula_calledproc names the caller only for the duration of the processformula
		' call.
		If procFormulaReqd Then
			frmmain.ChkandCallProcessIndexes("DUE_DATE", False, "", False)
			Processformula_calledproc = "duedatestolist"
			processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
			Processformula_calledproc = ""
		End If
		frmmain.lstDuedate.SelectionStart = 0
		Exit Sub

' The error path re-enables and shows the controls so the form is not left disabled.
ErrHandler:
		Call msglog(Err.Description & " duedatestolist ", False, True)
		frmmain.Frame3.Visible = True
		frmmain.txtname(4).Enabled = True
		frmmain.lstDuedate.Visible = True
		frmmain.frastatusdetails.Enabled = True
	End Sub
	''' <summary>
	''' Scans rows from the bottom up to row 20 for a column 17 entry of the form code+number. For
	''' example, "WTX+3" runs processformula on MSFGsw(3) from row 0. Only the lowest matching row
	''' is processed, and a non-numeric suffix jumps to ErrExit. rowsel and colsel are restored on
	''' both exits.
	''' </summary>
	Public Sub duedate_related_process_fromula(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, Optional ByRef avoidmain As Boolean = False)
		On Error GoTo ErrExit
		Dim varUCase As Integer
		Dim varRowno As Integer, varRowsel As Integer
		Dim varColsel As Integer
		Dim varForm As String, ij As Integer
		varRowsel = rowsel
		varColsel = colsel

		' The form values are copied into the grid first, so the formulas read current data.
		Call formtogrid(frmmain, msfgMain, -1, -1)

		For ij = msfgMain.Rows - 1 To 20 Step -1
			varRowno = InStr(1, msfgMain.TextMatrix(ij, 17), "+", CompareMethod.Binary)
			If varRowno > 0 Then
				varForm = UCase(Trim(Mid(msfgMain.TextMatrix(ij, 17), 1, varRowno - 1)))
				If varForm = "FBR" Or varForm = "WTX" Or varForm = "92E" Then
					varUCase = CShort(Mid(msfgMain.TextMatrix(ij, 17), varRowno + 1))
					rowsel = 0
					processformula(frmmain.MSFGsw(varUCase), rowsel, False, False, False, False, False, False, "", 0)
					Exit For
				End If
			End If
		Next ij

		rowsel = varRowsel
		colsel = varColsel
		Exit Sub
ErrExit:
		rowsel = varRowsel
		colsel = varColsel

		Call msglog(Err.Description & Space(10) & "duedate_related_process_fromula", False, True)
	End Sub
	''' <summary>
	''' The year is the text of cell (0,3) before its first "-". Without a dash, the Mid call raises
	''' an error and the handler logs it. The status comes from cell (0,20), or from (0,14) when
	''' (0,20) is blank.
	''' </summary>
	Sub check_old_file_date_settings(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef isopen As Boolean, ByRef procFormulaReqd As Boolean)
		Dim colNum As String
		Dim in_dex As String
		Dim val_ues As String
		Dim wnn As String
		Dim rs As New Recordset
		Dim strAss As String
		Dim aoStatus As String
		Dim tmpExpression As String
		Dim showMsg As Byte

		On Error GoTo Errlabel
		strAss = Trim(msfg1.TextMatrix(0, 3))

		If Trim(msfg1.TextMatrix(0, 20)) <> "" Then
			aoStatus = Get_status_chr(Trim(msfg1.TextMatrix(0, 20)), "")
		Else
			aoStatus = Get_status_chr(Trim(msfg1.TextMatrix(0, 14)), "")
		End If
		rs.Open("select * from date_setting where trim(asstyear)='" & Replace(Trim(Mid(strAss, 1, InStr(1, strAss, "-", CompareMethod.Binary) - 1)), "'", "''") & "' and ucase(trim(status))='" & Replace(UCase(Trim(aoStatus)), "'", "''") & "'", condue, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
		' showMsg is 1 only when not opening and otherwise keeps its default of 0. It is passed to
		' UpdateDateSetingsToGrid.
		If isopen = False Then
			showMsg = 1
		End If
		If rs.EOF = False And rs.BOF = False Then
			rs.MoveFirst()
			Do While rs.EOF = False
				tmpExpression = "\in_dex\colnum\windowname\"
				If are_empty(rs, tmpExpression, 1, 0, False) = False Then
					colNum = CStr(rs.Fields("colnum").Value)
					in_dex = Trim(rs.Fields("in_dex").Value)
					wnn = Trim(rs.Fields("windowname").Value)
					If colNum <> "" And in_dex <> "" Then
						val_ues = datevalidity(Trim(rs.Fields("values").Value), 0, 0)
						' A False result stops processing and returns without setting
						' procFormulaReqd.
						If UpdateDateSetingsToGrid(msfg1, in_dex, colNum, wnn, val_ues, showMsg) = False Then
							rs.Close()
							rs = Nothing
							Exit Sub
						End If
					End If
				End If
				rs.MoveNext()
			Loop
		End If
		rs.Close()
		rs = Nothing
		' This is reached after every row is applied, and also when the query returns no rows.
		procFormulaReqd = True
		Exit Sub

Errlabel:
		Call msglog(Err.Description & Space(10) & "check_old_file_date_settings", False, True)
		' On error the recordset is closed here and procFormulaReqd is left unchanged.
		close_recordsetcommon(rs, 0, 0, True)
	End Sub
#End Region
	''' <summary>
	''' Walks up from rw to the first row of the block that shares rw's column 14 value, never going
	''' below row 20. It then walks down through that block. Each column 16 value containing "C\" or
	''' "E\" is cut after the first backslash at or past position 3, and a counter starting at 1 is
	''' appended. For example, "C\5\9" becomes "C\5\1".
	''' </summary>
	Private Sub inc_xlnum_insubformflow(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rw As Integer)

		On Error GoTo ErrHandler
		Dim search_value As String
		Dim value_inc As Integer
		Dim i As Integer

		search_value = msfg1.TextMatrix(rw, 14)
		value_inc = 1
		i = rw
		While i >= 20
			If msfg1.TextMatrix(i, 14) <> search_value Then
				i = i + 1
				Exit While
			End If
			i = i - 1
		End While
		If i < 20 Then i = 20
		For i = i To msfg1.Rows - 1
			If msfg1.TextMatrix(i, 14) <> search_value Then Exit Sub
			If InStr(1, msfg1.TextMatrix(i, 16), "C\") > 0 Or InStr(1, msfg1.TextMatrix(i, 16), "E\") > 0 Then
				msfg1.TextMatrix(i, 16) = Mid(msfg1.TextMatrix(i, 16), 1, InStr(3, msfg1.TextMatrix(i, 16), "\")) & value_inc
				value_inc = value_inc + 1
			End If
		Next i
		Exit Sub

ErrHandler:
		Call msglog(Err.Description & Space(10) & "inc_xlnum_insubformflow", False, True)

	End Sub


End Module
