' Edits an Excel worksheet and the main grid on frmmain, and maps a six-character PIN string to a
' two-digit prefix group used to fill the locality and post office list. delete_nonErrorRows
' applies an AutoFilter to column A and deletes the rows it returns, except those named in a
' pipe-separated list. VC_flexrw_Othrthn_src_main writes a value into every consecutive grid row
' whose key column matches Rowind. Loadlist_Pincode reads the PIN text box, passes it to
' Get_PincodeTbl to find its prefix group, and hands that group to listloadLocality_postOfice.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB
Imports System.Data.OleDb
Partial Module modFunction3
	
	''' <summary>
	''' invalidDataRows holds worksheet row numbers separated by "|"; those rows survive the delete.
	''' The data start row is read from cell C1.
	''' </summary>
	Sub delete_nonErrorRows(ByVal importRange As Object, Optional ByRef invalidDataRows As String = "")
        Dim rowsToDelete As Object = Nothing
        On Error GoTo ErrHandler
        Dim ms As Object
        Dim xlWorksheet As Object, xlApplication As Object
        Dim myRange As Object, sRow As Integer
        Dim screen As Boolean, events As Boolean, alerts As Boolean
        Dim myRange1 As Object
		
		xlWorksheet = importRange.worksheet
		xlApplication = xlWorksheet.Application
		
		' The current screen, event and alert settings are saved so both the normal exit and
		' ErrHandler can put them back exactly as they were.
		screen = xlApplication.ScreenUpdating
		events = xlApplication.EnableEvents
		alerts = xlApplication.DisplayAlerts
		
		
		If screen Then xlApplication.ScreenUpdating = False
		If events Then xlApplication.EnableEvents = False
		If alerts Then xlApplication.DisplayAlerts = False
		
		sRow = Val(xlWorksheet.Cells(1, 3).value)
		
		If xlWorksheet.filtermode = True Or xlWorksheet.AutoFilterMode = True Then
			xlWorksheet.AutoFilterMode = False
		End If
		
		' The range starts one row above sRow so the filter has a header row, and ends at the last
		' row of importRange.
		myRange = xlWorksheet.Range(xlWorksheet.Cells(sRow - 1, 1), xlWorksheet.Cells(importRange.row + importRange.rows.count - 1, 1))
		
		myRange.AutoFilter(Field:=1, Operator:=12)
		
		On Error Resume Next
		' SpecialCells raises an error when no cell matches, so the error is suppressed here and
		' myRange1 stays Nothing, which skips the deletion.
		myRange1 = myRange.SpecialCells(CByte(12))
		On Error GoTo ErrHandler
		
		If Not myRange1 Is Nothing Then
			For	Each ms In myRange.SpecialCells(CByte(12)).rows
				' Both sides are wrapped in pipes so row 12 is not matched inside 112.
				If InStr("|" & invalidDataRows & "|", "|" & ms.row & "|") = 0 Then
					If rowsToDelete Is Nothing Then
						rowsToDelete = ms
					Else
						' The rows are merged with Union and deleted in one call, so removing a
						' row never shifts the row numbers of rows still waiting in the loop.
						rowsToDelete = xlApplication.Union(rowsToDelete, ms)
					End If
				End If
			Next ms
			
			If Not rowsToDelete Is Nothing Then
				rowsToDelete.delete()
				rowsToDelete = Nothing
			End If
		End If
		
		'Clear AutoFilter
		'**************
		If xlWorksheet.filtermode = True Or xlWorksheet.AutoFilterMode = True Then
			xlWorksheet.AutoFilterMode = False
		End If
		'**************
		
		myRange1 = Nothing
		myRange = Nothing
		
		' The header row used by the filter is left hidden after the filter is cleared.
		If xlWorksheet.Rows(sRow - 1).Hidden = False Then
			xlWorksheet.Rows(sRow - 1).Hidden = True
		End If
		
		xlApplication.ScreenUpdating = screen
		xlApplication.EnableEvents = events
		xlApplication.DisplayAlerts = alerts
		
		ms = Nothing
		xlWorksheet = Nothing
		xlApplication = Nothing
		Exit Sub
' Restores the saved application settings before logging, so a failure does not leave Excel with
' screen updating, events or alerts turned off.
ErrHandler: 
		ms = Nothing
		xlApplication.ScreenUpdating = screen
		xlApplication.EnableEvents = events
		xlApplication.DisplayAlerts = alerts
		
		myRange1 = Nothing
		myRange = Nothing
		xlWorksheet = Nothing
		xlApplication = Nothing
		Call msglog(Err.Description & Space(TokenStatistics) & "delete_nonErrorRows", False, True)
		
	End Sub
	
	''' <summary>
	''' On failure, ErrWhileMinorVerConv is set to 1 and the caller's rsvmc is cleared, since it is
	''' passed ByRef.
	''' </summary>
	Public Sub VC_flexrw_Othrthn_src_main(ByRef VersionCon_FileSave As Byte, ByRef colnum As String, ByVal Rowind As String, ByRef rsvmc As Recordset, ByVal val1 As String, ByRef PF_Pending_MAIN As String, ByRef ErrWhileMinorVerConv As Byte, ByRef new_Value As String, ByRef argument_col_str As String)
		
		'making value for flex rows (26,27)
		
        On Error GoTo Err_Handler
        Dim v_25_onlyFlexYN As Boolean
        Dim rw As Integer, Pich As String
		Dim tempstr As String
		Dim sRow As Integer
		Dim ErrRetryCount As Byte
		Dim s_arg_str As String
		' sRow is the first grid row for Rowind, and 0 means none. The loop below stops at the
		' first row whose key column differs from Rowind.
		sRow = searchforcategory((frmmain.msfg1), Rowind, 20, 0, "")
		
		If sRow <> 0 Then
			v_25_onlyFlexYN = False
			
			' When the Arguments field sets ONLYFLEX to YES, only rows whose column 9 is "0" are
			' written.
			If ay_First_part >= 2021 Then ' v_25_onlyFlexYN = True for direct flex row value addition
				If Not IsDBNull(rsvmc.Fields("Arguments").Value) Then
					s_arg_str = "ONLYFLEX"
					If UCase(Trim(getArgColVal(s_arg_str, rsvmc.Fields("Arguments").Value))) = "YES" Then
						v_25_onlyFlexYN = True
					End If
				End If
			End If
			
			With frmmain.msfg1
				For rw = sRow To .Rows - 1
					If Trim(.TextMatrix(rw, TokenSessionReference)) <> Trim(Rowind) Then
						Exit For
					End If
					If v_25_onlyFlexYN = False Or (v_25_onlyFlexYN = True And .TextMatrix(rw, 9) = "0") Then
						rowsel = rw
						colsel = CShort(colnum)
						If CDbl(colnum) = 13 Then
							' Pich is the position of "*" in Rowind. The text taken from column 8
							' runs from that position up to the next ".". For example, Rowind
							' "A*1" gives Pich 2, and "X1.5" gives "1".
							Pich = InStr(1, Trim(Rowind), "*")
							tempstr = .TextMatrix(rowsel, 8)
							tempstr = Mid(tempstr, CInt(Pich), InStr(CShort(Pich), tempstr, ".") - Pich)
							.TextMatrix(rowsel, CInt(colnum)) = setdatafornextFlexRow(Trim(val1), Pich, tempstr, ErrWhileMinorVerConv, True)
							If ErrWhileMinorVerConv = 1 Then
								Exit Sub
							End If
						Else
							' Writing falls through in order: a replacement rule, then a formula,
							' then the raw value followed by an input check.
							If replace_newvalue_ver_mc_yrch((frmmain.msfg1), val1, new_Value, colnum, rw, argument_col_str) = False Then
								If if_formula_get_result((frmmain.msfg1), rw, colnum, val1, argument_col_str) = False Then
									.TextMatrix(rw, CInt(colnum)) = val1
									check_and_make_input((frmmain.msfg1), argument_col_str, rw, CInt(Val(colnum)))
								End If
							End If
						End If
						If Val(colnum) = 17 Or Val(colnum) = 15 Then
							totalsubwindowcolumns = 5
							Call formatgrid((frmmain.msfg1), rw, "MAIN", -1)
						End If
						
						' Rows from 20 down, except column 12, record the row's column 14 text in
						' the pipe-separated PF_Pending_MAIN list. This is skipped when PFAfterVC
						' is "NO", and a null value counts as empty.
						If rw >= 20 And CDbl(colnum) <> 12 Then
							If Not IsDBNull(rsvmc.Fields("PFAfterVC").Value) Then
								tempstr = rsvmc.Fields("PFAfterVC").Value
							Else
								tempstr = ""
							End If
							If UCase(Trim(tempstr)) <> "NO" Then
								If InStr(1, "|" & PF_Pending_MAIN & "|", "|" & .TextMatrix(rw, TokenSessionReference) & "|", CompareMethod.Text) = 0 Then
									PF_Pending_MAIN = PF_Pending_MAIN & "|" & .TextMatrix(rw, 14)
								End If
							End If
						End If
						
						VersionCon_FileSave = 1
					End If
				Next rw
				
			End With
		End If
		Exit Sub
Err_Handler: 
		' Retries up to three times with a one-second pause. Resume runs the failing statement
		' again, and ErrRetryCount keeps its count for this call only.
		If ErrRetryCount < 3 Then
			ErrRetryCount = ErrRetryCount + 1
			Sleep(1000)
			Call SpecialErrorMsgLog(Err.Description, "VC_flexrw_Othrthn_src_main", "Rowind:" & Rowind & "," & "colnum:" & colnum & "," & "sRow:" & sRow & "," & "retry:" & ErrRetryCount, Nothing, True, True, False, False, -1)
			Resume 
		End If
		ErrWhileMinorVerConv = 1
		Call SpecialErrorMsgLog(Err.Description, "VC_flexrw_Othrthn_src_main", "Rowind:" & Rowind & "," & "colnum:" & colnum & "," & "sRow:" & sRow, Nothing, True, True, False, False, -1)
		rsvmc = Nothing
		versionopenflag = False
	End Sub
	
	''' <summary>
	''' Returns the table entry that covers the first two characters of the PIN, for example
	''' "560001" gives "51-56" and "221005" gives "22". It returns "" on no match, on blank input or
	''' input shorter than six characters, or when the year check fails.
	''' </summary>
	Public Function Get_PincodeTbl(ByVal pincodestr As String, Optional ByVal frmFormula As Boolean = False) As String
		
		Dim j As Integer
		Dim sf As String
		Dim PINsf As String
		Dim PINss As String
		Get_PincodeTbl = ""
		On Error GoTo ErrHandler
		
        ' Setting frmFormula to True skips the year check.
        If ay_First_part < "2024" And frmFormula = False Then Exit Function
        Get_PincodeTbl = ""
        If Trim(pincodestr) = "" Then Exit Function
        pincodestr = Replace(pincodestr, " ", "")
        If Len(pincodestr) < 6 Then Exit Function

		sf = Mid(pincodestr, 1, 2)
		
		Dim arPINArray() As String
		arPINArray = Split("11-17|18-21|22|23-24|25-27|28-32|33-38|39-42|43-45|46-48|49-50|51-56|57-60|61-63|64-72|73-75|76-77|78-79|80-82|83-85", "|")
		For j = LBound(arPINArray) To UBound(arPINArray)
			If InStr(1, arPINArray(j), "-") > 0 Then
				PINss = Mid(arPINArray(j), 1, 2)
				' Each bound is read from a fixed position, so every range entry must be two
				' digits, a hyphen, then two digits.
				PINsf = Mid(arPINArray(j), 4, 2)
				'If PIN >= 11000<= 17000 (Locality ) 18000<= 21000
				If Val(sf) >= Val(PINss) And Val(sf) <= Val(PINsf) Then
					Get_PincodeTbl = arPINArray(j)
					Exit Function
				End If
			Else
				'If PIN = 11000 (Locality)
				If sf = arPINArray(j) Then
					Get_PincodeTbl = arPINArray(j)
					Exit Function
				End If
			End If
		Next j
		
		Exit Function
ErrHandler: 
		Get_PincodeTbl = ""
		Call msglog(Err.Description & Space(TokenStatistics) & "Get_PincodeTbl", False, True)
	End Function
	
	'*******************************************************************
	Public Function Loadlist_Pincode(ByVal Index As Integer, ByVal curtxt As Integer, Optional ByVal listtext As String = "", Optional ByVal PincodeChange As Boolean = False, Optional ByVal AvoidAutoselect As Boolean = False, Optional ByVal avoidshwmsg As Boolean = False, Optional ByVal Showlist As Boolean = False) As Boolean
		'*******************************************************************
		'This Function Will Fill List of Locality & Post Office and Will
		'Display it in the List Area...
		'This Function is Called From " loadtextfromcmbselectedindex "
		'Function.
		'*******************************************************************
		
		
        On Error GoTo ErrHandler
        Dim tmpstr As String
        Dim Loc_PinTit As String

        If ay_First_part < "2024" Then Exit Function
        Loadlist_Pincode = False

        ' From 2050 on, a checked chkState stops the list from loading.
        If ay_First_part >= "2050" Then If frmmain.chkState.CheckState = System.Windows.Forms.CheckState.Checked Then Exit Function

        tmpstr = Trim(frmmain.txtname(8).Text)
        tmpstr = Replace(tmpstr, " ", "")
        If Trim(tmpstr) = "" Then Exit Function
        ' Only an exact six-character PIN, after spaces are removed, is looked up. Any other
        ' length returns False.
        If Len(tmpstr) <> 6 Then Exit Function

        Loc_PinTit = Get_PincodeTbl(tmpstr, False)

        If Trim(Loc_PinTit) <> "" Then
            ' Returns True only when listloadLocality_postOfice reports success. Otherwise the
            ' function returns its default of False.
            If listloadLocality_postOfice(Loc_PinTit, tmpstr, Index, curtxt, listtext, PincodeChange, AvoidAutoselect, avoidshwmsg, Showlist) Then Return True
        Else
            If ay_First_part >= "2050" Then
                ' A PIN with no matching prefix group shows message 2189 unless avoidshwmsg is
                ' set.
                If Len(tmpstr) = 6 Then If avoidshwmsg = False Then Call MsgWelrezo("2189", "", "", "")
            End If
        End If
        Exit Function

ErrHandler:
        Loadlist_Pincode = False
        Call msglog(Err.Description & Space(TokenStatistics) & "Loadlist_Pincode", False, True)
    End Function

End Module
