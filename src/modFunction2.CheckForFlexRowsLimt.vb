' Checks whether the caret-separated entry lists in the grid for SA/AT, salary TDS, other TDS and,
' for form "4S", TCS are too long for the ITR form. Each list is read from column 7 of the row
' that getrownum finds, and its count of "^" characters is compared with a fixed limit. Any
' overflow makes the function return False and show one combined message.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Module modFunction2
	
	Private Function CheckForFlexRowsLimt(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal FormName As String) As Boolean
		On Error GoTo ErrHandler
		Dim len2 As Integer
		Dim lentemp As Integer
		Dim temp As String
		Dim text As String = ""
		' Starts True, so any form name other than "1" or "4S" passes without a check.
		CheckForFlexRowsLimt = True
		If Trim(FormName) = "1" Or UCase(Trim(FormName)) = "4S" Then
			' code for SA/AT
			temp = Trim(msfg.get_TextMatrix(getrownum("~3933R~", 1, msfg, 1), 7))
			len2 = Len(temp)
			lentemp = Len(Replace(temp, "^", ""))
			' Removing every "^" and subtracting the lengths counts them: "a^b^c" gives 5 - 3 = 2.
			If len2 - lentemp > 32 Then
				CheckForFlexRowsLimt = False
				text = "Self Assessement/Advance Tax, "
			End If
			' code for tds from salary
			temp = Trim(msfg.get_TextMatrix(getrownum("~3581UR~", 1, msfg, 1), 7))
			len2 = Len(temp)
			lentemp = Len(Replace(temp, "^", ""))
			If len2 - lentemp > 30 Then
				CheckForFlexRowsLimt = False
				text = text & "TDS from salary, "
			End If
			' code for tds from others
			temp = Trim(msfg.get_TextMatrix(getrownum("~6349UR~", 1, msfg, 1), 7))
			len2 = Len(temp)
			lentemp = Len(Replace(temp, "^", ""))
			If len2 - lentemp > 31 Then
				CheckForFlexRowsLimt = False
				text = text & "TDS other than salary, "
			End If
			If UCase(Trim(FormName)) = "4S" Then
				' code for TCS
				temp = Trim(msfg.get_TextMatrix(getrownum("~6450UR~", 1, msfg, 1), 7))
				len2 = Len(temp)
				lentemp = Len(Replace(temp, "^", ""))
				If len2 - lentemp > 30 Then
					CheckForFlexRowsLimt = False
					text = text & "TCS,"
				End If
			End If
		End If
		text = Trim(text)
		If Trim(text) <> "" Then
			text = "Number of entries in " & Mid(text, 1, Len(text) - 1) & " have exceeded the maximum number of rows possible in the ITR" & FormName & ". Therefore ITR cannot be generated. Please generate e-return or different ITR."
			MsgBoxvb6(text, MsgBoxStyle.Information, ProductTitle)
		End If
		Exit Function
ErrHandler: 
		' An error is only logged, and the function returns whatever result was set before it.
		msglog(Err.Description & Space(10) & "CheckForFlexRowsLimt", False, True)
	End Function
End Module
