' Normalizes one grid row's value in place before it is written to XML or JSON, steering each step
' by metadata read from that row's columns in msfgxml. Control runs through early exits for empty
' nillable values and bracketed formulas, then a swap between M1 and M3 rows of the forms grid,
' then cleanup by data type (column 12), and last, cleanup by pattern (column 20). The routine
' reads the shared GST_Software and ay_First_part flags and the MDIItax forms grid. The result
' comes back only through the ByRef value, and a runtime error fills error_desc instead of being
' raised.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ModXML
#Region "Common Routine for XML Processing"

	''' <summary>
	''' value is read and rewritten in place; row indexes msfgxml, while FormsRow indexes the
	''' MDIItax forms grid. When conformla is empty it falls back to column 10. Specialxmlflag 3 or
	''' 4 turns on the nillable early exit and skips the M1/M3 step. error_desc is written only by
	''' the error handler, so callers must check it to detect failure.
	''' </summary>
	Public Sub XMLReplace(ByRef msfgxml As AxwingridCAERPV1.Axwingrid, ByRef value As String, ByRef row As Integer, Optional ByRef FormsRow As Integer = 0, Optional ByRef Specialxmlflag As Byte = 0, Optional ByRef SetNillable As Boolean = False, Optional ByVal json As Byte = 0, Optional ByRef error_desc As String = "", Optional ByVal conformla As String = "")
		' Any runtime error jumps to ErrHandler, for example a bad row index or a non-numeric
		' column reference. Because value is ByRef, it keeps whatever partial changes were made
		' before the failure.
		On Error GoTo ErrHandler

        ''***************************
        'Description:(1)Suppress non-essential tags(empty and repeatable)If Tag is rpeatable check only First Tag
        '(3)Prevents Negative,LargeDigint,Prevent Empty Data for TypeofData="Decimal" and "Integer"
        '(7)Remover Space
        '(13)Patern Validations
        '****************************************
        Dim value1 As String
        Dim Pattern As String
        Dim dplaces As String
        ' An empty value returns untouched only when Specialxmlflag is 3 or 4 and either
        ' SetNillable is True or column 3 is blank or "-" with column 35 reading TRUE. Every other
        ' empty value continues on, and the type rules below may turn it into "0".
        If Trim(value) = "" Then
            If Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                If SetNillable = True Then
                    Exit Sub
                ElseIf Trim(msfgxml.TextMatrix(row, 3)) = "" Or Trim(msfgxml.TextMatrix(row, 3)) = "-" Then
                    If Trim(UCase(msfgxml.TextMatrix(row, 35))) = "TRUE" Then
                        Exit Sub
                    End If
                End If
            End If
        End If ' (1)Suppress  non-essential tags(empty and repeatable)

        ' The "$%S$%" marker becomes one space, matched case-insensitively and at every
        ' occurrence: "A$%S$%B" gives "A B". This runs before the formula check, so the change
        ' holds even if the next lines exit.
        If GST_Software = 0 And ay_First_part >= 2020 Then
            If value IsNot Nothing AndAlso VB.InStr(1, value, "$%S$%", CompareMethod.Text) > 0 Then
                value = VB.Replace(value, "$%S$%", VB.Space(1), 1, -1, CompareMethod.Text)
            End If
        End If

        If conformla = "" Then conformla = msfgxml.TextMatrix(row, 10)
        ' A formula containing "[" stops all further normalization for this row.
        If VB.InStr(1, conformla, "[") > 0 Then Exit Sub
        Dim transType As String = msfgxml.TextMatrix(row, 12)

        Dim tagName As String = msfgxml.TextMatrix(row, 27)
		Dim maxLen As String = msfgxml.TextMatrix(row, 30)
		' Text is read from column 1 of the forms row given by FormsRow. The checks are substring
		' tests, so any text containing "M1" or "M3" matches.
		If Not (Specialxmlflag = 3) And Not (Specialxmlflag = 4) Then
			Dim RowIndex As String = My.Forms.MDIItax.MSFGforms.TextMatrix(FormsRow, 1)

            ' For a non-empty M1 value, every forms row is scanned. If any M3 row's cell is blank
            ' once dashes are removed, the M1 value is cleared and the scan stops.
            If VB.InStr(1, RowIndex, "M1") > 0 Then
				If value <> "" Then
                    For indexjnk As Integer = 0 To My.Forms.MDIItax.MSFGforms.Rows - 1
                        If VB.InStr(1, My.Forms.MDIItax.MSFGforms.TextMatrix(indexjnk, 1), "M3") > 0 Then
                            ' Each row chooses its own data column: Val of its column 6, converted
                            ' with CInt. Non-numeric text gives 0, so column 0 would be read.
                            If Trim(Replace(My.Forms.MDIItax.MSFGforms.TextMatrix(indexjnk, CInt(Val(My.Forms.MDIItax.MSFGforms.TextMatrix(indexjnk, 6)))), "-", "")) = "" Then
                                value = ""
                                Exit For
                            End If
                        End If
                    Next
                End If
            Else
				' For an empty M3 value, rows are scanned from the bottom up, stopping before row
				' 0. The trimmed value of the lowest M1 row is copied: with M1 rows 3 and 7, row 7
				' wins.
				If VB.InStr(1, RowIndex, "M3") > 0 Then
					If value = "" Then
                        'if M3 is selected then take M1 value
                        For indexjnk As Integer = My.Forms.MDIItax.MSFGforms.Rows - 1 To 1 Step -1
                            If VB.InStr(1, My.Forms.MDIItax.MSFGforms.TextMatrix(indexjnk, 1), "M1") > 0 Then
                                value = Trim(My.Forms.MDIItax.MSFGforms.TextMatrix(indexjnk, CInt(Val(My.Forms.MDIItax.MSFGforms.TextMatrix(indexjnk, 6)))))
                                Exit For
                            End If
                        Next
                    End If
				End If
			End If
		End If 'Specialxmlflag=DuringPDftoXML

		' Type handling is skipped when column 12 is "-" or empty. The Select compares the
		' uppercased type, so matching ignores case.
		If transType <> "-" And transType <> "" Then
            Dim TrimmedtransType As String = UCase(transType)
            Select Case TrimmedtransType
                Case "DATE"
                    If value <> "" Then
                        ' The date is passed through datevalidity first. Only if the result is
                        ' recognized as a date is it reformatted, with the target format appended
                        ' to the value as one argument.
                        value = modFunction.datevalidity(value)
                        'if formula is to pick from pdf data. then we are getting raw date from pdf. 
                        'in previous year since transtype is always String ,we were getting date to pick from preference dialogue or first character of list 
                        If CommonObj.is_date_fromDLL(value) = True Then
                            value = get_required_format(value & ",YYYY-MM-DD)")
                        End If
                    End If
                Case "NONNEGATIVEINTEGER", "UNSIGNEDINT", "UNSIGNEDLONG"
                    ' Commas are dropped, the text is uppercased and "NIL" is removed: "1,234"
                    ' gives "1234", and "nil" gives "".
                    value = VB.Replace(UCase(VB.Replace(value, ",", "")), "NIL", "")
                    If value <> "" Then 'TypeofData="Integer"
                        ' Tag names containing "KT" keep the cleaned text as is. For UNSIGNEDLONG
                        ' from 2020 on, Val keeps fractions ("12.7" stays "12.7"). Every other
                        ' case truncates with Int ("12.7" gives "12"), and Val stops at the first
                        ' non-numeric character ("12AB" gives "12").
                        If Not (VB.InStr(1, UCase(tagName), "KT") > 0) Then
                            If ay_First_part >= 2020 And UCase(transType) = "UNSIGNEDLONG" Then
                                value = CStr(Val(value))
                            Else
                                value = CStr(Int(Val(value)))
                            End If
                        End If
                        ' to make direct EXEMPT and other amount tags zero if csv does not have all columns
                    Else
                        ' An empty value defaults to "0" only when the uppercased tag name has
                        ' none of the letters K, H, G, E, F or Z. "TOTAL" becomes "0"; "INCOME"
                        ' stays empty.
                        If VB.InStr(1, UCase(tagName), "K") <= 0 And VB.InStr(1, UCase(tagName), "H") <= 0 And VB.InStr(1, UCase(tagName), "G") <= 0 And VB.InStr(1, UCase(tagName), "E") <= 0 And VB.InStr(1, UCase(tagName), "F") <= 0 And VB.InStr(1, UCase(tagName), "Z") <= 0 Then
                            value = "0"
                        End If
                    End If

                Case "INTEGER", "LONG"
                    value = VB.Replace(UCase(VB.Replace(value, ",", "")), "NIL", "")
                    If value <> "" Then 'TypeofData="Integer"
                        If Not (VB.InStr(1, UCase(tagName), "KT") > 0) Then
                            ' JSON output under GST_Software 0 keeps fractions through Val.
                            ' Otherwise Int floors the number, so "-3.5" gives "-4".
                            If GST_Software = 0 And json = 1 Then
                                value = CStr(Val(value))
                            Else
                                value = CStr(Int(Val(value)))
                            End If
                        End If
                        ' to make direct EXEMPT and other amount tags zero if csv does not have all columns
                    Else
                        ' Outside GST_Software 1 the same letter rule decides the zero default.
                        ' Under GST_Software 1, an empty value becomes "0" only when column 4
                        ' contains "/RD/", in any case.
                        If GST_Software <> 1 Then
                            If VB.InStr(1, UCase(tagName), "K") <= 0 And VB.InStr(1, UCase(tagName), "H") <= 0 And VB.InStr(1, UCase(tagName), "G") <= 0 And VB.InStr(1, UCase(tagName), "E") <= 0 And VB.InStr(1, UCase(tagName), "F") <= 0 And VB.InStr(1, UCase(tagName), "Z") <= 0 Then
                                value = "0"
                            End If
                        Else
                            If VB.InStr(1, CStr(msfgxml.TextMatrix(row, 4)), "/RD/", CompareMethod.Text) > 0 Then
                                value = "0"
                            End If
                        End If
                    End If
                Case "FLOAT", "DECIMAL", "DOUBLE", "NUMBER"
                    value = VB.Replace(UCase(VB.Replace(value, ",", "")), "NIL", "")
                    ' An empty DECIMAL or NUMBER becomes "0" only when column 4 has "/RD/". An
                    ' empty FLOAT is set to "0" further down, and an empty DOUBLE stays empty.
                    If value = "" Then
                        If UCase(transType) = "DECIMAL" Or UCase(transType) = "NUMBER" Then ' TypeofData="Decimal"
                            If VB.InStr(1, CStr(msfgxml.TextMatrix(row, 4)), "/RD/", CompareMethod.Text) > 0 Then
                                value = "0"
                            End If
                        End If
                    End If
                    If value <> "" Then 'Formatiing.If Number of Decimal places is Specified Then Special Format
                        If UCase(transType) = "DECIMAL" Or UCase(transType) = "NUMBER" Then ' TypeofData="Decimal"
                            ' format has to correspond to DataLocation
                            dplaces = msfgxml.TextMatrix(row, 31)
                            ' dplaces comes from column 31. Unless column 4 contains "/AC/", the
                            ' value is formatted to that many decimals and then passed through
                            ' Val, which drops trailing zeros. With 2 places, "12.3456" gives
                            ' "12.35" and "5" gives "5.00", then "5".
                            If Val(dplaces) > 0 Then
                                ' suppress two digit precision
                                If (VB.InStr(1, CStr(msfgxml.TextMatrix(row, 4)), "/AC/", CompareMethod.Text)) = 0 Then
                                    value = CStr(Val(VB.Compatibility.VB6.Support.Format(value, "######################0." & New String("0"c, CInt(Val(dplaces))) & "")))
                                End If
                                ' Column 21 holds the allowed length. If it is empty, Val gives 0,
                                ' so any non-empty value is passed through Val here.
                                If VB.Len(value) > Val(msfgxml.TextMatrix(row, 21)) Then 'Validating the lenght defined in FormatConverstionTable
                                    value = CStr(Val(value)) 'Removing trailing Zeroes
                                End If
                            End If

                            ' Under GST_Software 1, every non-empty DECIMAL or NUMBER ends as its
                            ' Val form, with no trailing zeros.
                            If GST_Software = 1 Then
                                value = CStr(Val(value))
                            End If
                        End If
                    Else
                        If UCase(transType) = "FLOAT" Then ' CODUCTION OF VALUE OF TRANSACTIONS Thru Multiple TXNTYPES then it has some decimal values
                            value = "0"
                        End If
                    End If
                Case "DECIMALFRAC", "DECIMAL0", "DECIMALEMPTY"
                    value = VB.Replace(UCase(VB.Replace(value, ",", "")), "NIL", "")
                    dplaces = msfgxml.TextMatrix(row, 31)
                    ' Val returns 0 for non-numeric text such as "ABC", so that text is treated as
                    ' zero. Non-zero values keep their padded decimals as text: "5" with 2 places
                    ' gives "5.00". With dplaces 0, the cleaned text is left as is.
                    If Val(value) <> 0 Then
                        If Val(dplaces) > 0 Then
                            value = VB.Compatibility.VB6.Support.Format(value, "######################0." & New String("0"c, CInt(Val(dplaces))) & "")
                        End If
                    Else
                        ' A zero value is written three ways by type: DECIMALFRAC gives "0.00" for
                        ' 2 places, DECIMAL0 gives "0", and DECIMALEMPTY gives "".
                        If UCase(transType) = "DECIMALFRAC" Then
                            If Val(dplaces) > 0 Then
                                value = VB.Compatibility.VB6.Support.Format("0", "######################0." & New String("0"c, CInt(Val(dplaces))) & "")
                            End If
                        Else
                            If UCase(transType) = "DECIMAL0" Then
                                value = "0"
                            Else
                                If UCase(transType) = "DECIMALEMPTY" Then
                                    value = ""
                                End If
                            End If
                        End If
                    End If
                Case "TOKEN"
                    ' Tabs, carriage returns and line feeds become spaces, and the loop then
                    ' collapses runs of spaces: "a" tab tab "b" gives "a b". One leading or
                    ' trailing space survives.
                    value = VB.Replace(value, Chr(9), " ")
                    value = VB.Replace(value, vbCr, " ")
                    value = VB.Replace(value, vbLf, " ")
                    While VB.InStr(1, value, "  ") > 0
                        value = VB.Replace(value, "  ", " ")
                    End While
                Case "BOOLEAN"
                    If value <> "" Then
                        ' A non-empty value is trimmed and lowercased: " TRUE " gives "true".
                        value = Trim(LCase(value))
                    End If
            End Select
		End If 'Transtype<>NULL

        If (GST_Software = 1 Or json = 1) And VB.InStr(1, maxLen, "$%") > 0 Then 'This maxLen Will Return extra something like $%HELLO So Taking A substring
            value1 = UCase(Trim(VB.Mid(maxLen, 1, VB.InStr(1, maxLen, "$%", CompareMethod.Binary) - 1)))
        Else
            value1 = UCase(Trim(maxLen))
        End If

        ' The pattern in column 20 is tested against a fixed chain, either by exact string
        ' equality or by containing a "$%LIKE$%"-wrapped fragment. Only the first matching branch
        ' runs, so the order of branches decides the outcome. Most branches remove spaces and
        ' uppercase.
        Pattern = msfgxml.TextMatrix(row, 20)
        If Pattern <> "-" And Pattern <> "" Then
            If value <> "" Then 'Pattern and value
                If Pattern = "[0-9]{1,6}" Then
                    value = VB.Replace(value, " ", "")
                ElseIf Pattern = "[0-9]{1,5}" Then
                    value = VB.Replace(value, " ", "")
                ElseIf Pattern = "[A-Z][A-Z][A-Z][A-Z][A-Z]\d\d\d\d[A-Z]" Then
                    value = UCase(VB.Replace(value, " ", ""))
                ElseIf Pattern = "[A-Z][A-Z][A-Z][A-Z]\d\d\d\d\d[A-Z]" Then
                    value = UCase(VB.Replace(value, " ", ""))
                ElseIf Pattern = "[A-Z]{5}[0-9]{4}[A-Z]{1}" Then
                    value = UCase(VB.Replace(value, " ", ""))          ' Form 3c-fbd PanOfBuyer
                    ''Form 3c-fbd PanOfIntermediary || Form 3CD PanOfReportingCa
                ElseIf Pattern = "[A-Z]{4}[0-9]{5}[A-Z]{1}|[0]" Then      ' Form 3c-fbd PanOfIntermediary
                    value = UCase(VB.Replace(value, " ", ""))
                ElseIf VB.InStr(1, Pattern, "[a-zA-Z0-9]") > 0 And VB.Replace(Pattern, "[a-zA-Z0-9]", "") = "" Then
                    If UCase(Trim(msfgxml.TextMatrix(row, 2))) = "GSTINNO" Then
                        value = VB.Replace(value, " ", "")
                    Else
                        value = UCase(value)  ' Form 3c-fbd PanOfBuyer
                    End If
                ElseIf Pattern = "[A-Za-z]{5}[0-9]{4}[A-Za-z]" Then
                    value = UCase(VB.Replace(value, " ", ""))    '  ITR Pan OF ProvisionalTAN
                    ''Form 3c-fbd PanOfIntermediary || Form 3CD PanOfReportingCa
                ElseIf InStr(1, Pattern, "$%LIKE$%[A-Z][A-Z][A-Z][PHT][A-Z][0-9][0-9][0-9][0-9][A-Z]$%LIKE$%", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))    '  ITR Pan OF ProvisionalTAN
                ElseIf InStr(1, Pattern, "$%LIKE$%[A-Z][A-Z][A-Z][PH][A-Z][0-9][0-9][0-9][0-9][A-Z]$%LIKE$%", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))    '  ITR Pan OF ProvisionalTAN
                ElseIf InStr(1, Pattern, "$%LIKE$%[A-Z][A-Z][A-Z][PHF][A-Z][0-9][0-9][0-9][0-9][A-Z]$%LIKE$%", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))    ' Pan
                ElseIf InStr(1, Pattern, "$%LIKE$%[A-Z][A-Z][A-Z][P][A-Z][0-9][0-9][0-9][0-9][A-Z]$%LIKE$%", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))    ' Pan

                ElseIf InStr(1, Pattern, "$%LIKE$%[A-Za-z][A-Za-z][A-Za-z][A-Za-z][A-Za-z][0-9][0-9][0-9][0-9][A-Za-z]$%OR$%[A-Za-z][A-Za-z][A-Za-z][A-Za-z][0-9][0-9][0-9][0-9][0-9][A-Za-z]$%LIKE$%$%LIKE_ERRMSG$%1335$%LIKE_ERRMSG$%", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))    ' Pan
                ElseIf InStr(1, Pattern, "$%LIKE$%[a-zA-Z][a-zA-Z][a-zA-Z][a-zA-Z][0-9][0-9][0-9][0-9][0-9][a-zA-Z]$%LIKE$%", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))    ' Pan
                ElseIf InStr(1, Pattern, "$%LIKE$%$%OR$%[A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z]$%LIKE$%$%LIKE_ERRMSG$%1564$%LIKE_ERRMSG$%", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))    ' Pan,tin now in MH wich is of 6 digit.virtual no i.e 99,9999
                ElseIf InStr(1, Pattern, "$%LIKE$%[0-9][0-9][0-9][0-9][0-9][0-9]$%LIKE$%", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))    ' Pan,tin now in MH wich is of 6 digit.virtual no i.e 99,9999

                ElseIf InStr(1, Pattern, "$%LIKE$%[a-zA-Z][a-zA-Z][a-zA-Z][abcfghljpteABCFGHLJPTE][a-zA-Z][0-9][0-9][0-9][0-9][a-zA-Z]$%LIKE$%", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))    ' Pan

                ElseIf Trim(Pattern) = "|(\s*[0-9a-zA-Z_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&""]+\s*)+" Or Trim(Pattern) = "|(\s*([\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&""][\s\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&""]*)\s*)" Or Trim(Pattern) = "|(\s*([\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&][\s\w\d_=!@#$%\^*\(\){}\[\]\|\\:;',\.\?/~`\-\+<>&]*)\s*)" Then
                    value = VB.Replace(value, vbCrLf, " ")
                    value = VB.Replace(value, vbCr, " ")
                    value = VB.Replace(value, vbLf, " ")
                ElseIf StrComp(Pattern, "$%LIKE$%[0-9][0-9][A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z][0-9A-Z][0-9A-Z][0-9A-Z]$%LIKE$%$%LIKE_ERRMSG$%1843$%LIKE_ERRMSG$%", CompareMethod.Text) = 0 And (UCase(Trim(msfgxml.TextMatrix(row, 2))) = "GSTRNO" Or UCase(Trim(msfgxml.TextMatrix(row, 2))) = "GSTINNO") Then
                    value = VB.Replace(value, " ", "")
                ElseIf VB.InStr(1, Pattern, "HYD[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%VPN[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%BBN[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%BPL[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%JBP[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%CHE[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%CMB[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%MRI[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%DEL[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%CAL[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%MRT[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%AHM[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%BRD[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%RKT[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%SRT[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%BLR[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%AGR[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%KNP[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%CHN[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%TVD[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%ALD[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%LKN[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%MUM[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%NGP[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%AMR[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%JLD[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%PTL[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%RTK[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%KLP[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%NSK[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%PNE[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%PTN[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%RCH[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%JDH[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%JPR[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]$%OR$%SHL[A-Z][0-9][0-9][0-9][0-9][0-9][A-Z]", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))
                ElseIf InStr(1, Pattern, "$%LIKE$%[0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9]$%LIKE$%", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))
                ElseIf InStr(1, Pattern, "$%LIKE$%[0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9]$%LIKE$%", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))    ' Pan
                ElseIf InStr(1, Pattern, "$%LIKE$%[1-9][0-9][0-9][0-9][0-9][0-9]$%LIKE$%", CompareMethod.Text) > 0 Or InStr(1, Pattern, "$%LIKE$%[1-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9]$%LIKE$%", CompareMethod.Text) > 0 Then
                    value = UCase(VB.Replace(value, " ", ""))    ' Pan

                ElseIf GST_Software = 0 And (ay_First_part >= 2021 Or Specialxmlflag = 3) And json = 1 And (Pattern = "([12]\d{3}-(0[1-9]|1[0-2])-(0[1-9]|[12]\d|3[01]))" Or Pattern = "([12]\d{3}-(0[1-9]|1[0-2])-(0[1-9]|[12]\d|3[01]))|0001-01-01") Then
                    ' cbd change frm 15ca change xml
					value = modFunction.datevalidity(value, 0, 0)
                    'if formula is to pick from pdf data. then we are getting raw date from pdf. 
                    'in previous year since transtype is always String ,we were getting date to pick from preference dialogue or first character of list 
                    If CommonObj.is_date_fromDLL(value) = True Then
                        value = get_required_format(value & ",YYYY-MM-DD)")
                    End If
                ElseIf GST_Software = 1 Then
                    ' Under GST_Software 1, unmatched patterns change nothing except these listed
                    ' ones. Even then, spaces are stripped only when column 17 is exactly "15" and
                    ' column 2 contains "tin", in any case.
                    If Pattern = "^[a-zA-Z0-9._\s]+$" Or Pattern = "^[a-zA-Z0-9]+$" Or Pattern = "^[0-9]{2}[a-zA-Z]{5}[0-9]{4}[a-zA-Z]{1}[1-9A-Za-z]{1}[C]{1}[0-9a-zA-Z]{1}$|^$" Or Pattern = "^[0-9]{2}[a-zA-Z]{5}[0-9]{4}[a-zA-Z]{1}[1-9A-Za-z]{1}[Zz1-9A-Ja-j]{1}[0-9a-zA-Z]{1}$|^$" Or Pattern = "^(([0-9]{2}[a-zA-Z]{5}[0-9]{4}[a-zA-Z]{1}[1-9A-Za-z]{1}[Zz1-9A-Ja-j]{1}[0-9a-zA-Z]{1})|([0-9]{4}[A-Z]{3}[0-9]{5}[UO]{1}[N][A-Z0-9]{1}))$" Or Pattern = "^[0-9]{2}[a-zA-Z]{5}[0-9]{4}[a-zA-Z]{1}[1-9A-Za-z]{1}[Zz1-9A-Ja-j]{1}[0-9a-zA-Z]{1}$" Or Pattern = "^[0-9]{2}[a-zA-Z]{4}[a-zA-Z0-9]{1}[0-9]{4}[a-zA-Z]{1}[1-9A-Za-z]{1}[D]{1}[0-9a-zA-Z]{1}$" Or Pattern = "^([0-9]{2}[a-zA-Z]{5}[0-9]{4}[a-zA-Z]{1}[1-9A-Za-z]{1}[Zz1-9A-Ja-j]{1}[0-9a-zA-Z]{1})|([0-9]{4}[a-zA-Z]{3}[0-9]{5}[N][R][0-9a-zA-Z]{1})|([9][9][0-9]{2}[a-zA-Z]{3}[0-9]{5}[O][S][0-9a-zA-Z]{1})|([0-9]{4}[A-Z]{3}[0-9]{5}[UO]{1}[N][A-Z0-9]{1})|([0-9]{2}[a-zA-Z]{4}[a-zA-Z0-9]{1}[0-9]{4}[a-zA-Z]{1}[1-9A-Za-z]{1}[DK]{1}[0-9a-zA-Z]{1})$" Or Pattern = "^([0-9]{2}[a-zA-Z]{5}[0-9]{4}[a-zA-Z]{1}[1-9A-Za-z]{1}[Zz1-9A-Ja-j]{1}[0-9a-zA-Z]{1})$" Then
                        If msfgxml.TextMatrix(row, 17) = "15" And InStr(1, msfgxml.TextMatrix(row, 2), "tin", CompareMethod.Text) > 0 Then
                            value = VB.Replace(value, " ", "")       ' tin No
                        End If
                    End If
                End If
			End If 'PattenValidator & value
		End If 'Pattern
		' The normal path must leave here so it does not fall into the handler.
		Exit Sub
ErrHandler: 
		' The caller learns of the failure through error_desc, which holds the error text, ten
		' spaces and the routine name. The log entry gets an "_EH" suffix so it can be told apart.
		error_desc = Err.Description & Space(10) & "xmlReplace"
		msglog(Err.Description & Space(10) & "xmlReplace_EH", False, True)
	End Sub
#End Region
End Module
