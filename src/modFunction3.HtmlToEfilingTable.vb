' Moves tabular data from HTML into grids. readHTML cuts the HTML at each <TABLE marker and, for
' every row of the source grid, picks the section that holds that row's token. It hands that
' section to read to fill the destination grid, then writes the first and last destination rows
' back onto the source row. removeHTMLAttributes strips one tag, opening and closing, from a
' string. splitValuesAndInsertToEfilingTable takes pipe-separated column names and values for one
' acknowledgement number, finds or adds its row in a status grid and writes the values there,
' merging Status text with what is already stored; the recordset is only searched and read.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Security.Cryptography
Partial Module modFunction3

	''' <summary>
	''' Source grid columns: 0 holds the token to search for, 4 an argument string whose COUNT picks
	''' the matching table, 5 receives the destination row count before reading (the first row to be
	''' added) and 6 the last destination row.
	''' </summary>
	Public Sub readHTML(ByRef MsfgSource As AxwingridCAERPV1.Axwingrid, ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByVal strHTML As String, Optional ByRef replaceHTMLtags As Boolean = False, Optional ByRef readTH As Boolean = False, Optional ByRef Form26AS_Import_Click As Boolean = False)
        On Error GoTo ErrHandler
        Dim tblrow As Integer
        Dim TblColVal As String
        Dim tagindx As Integer
        Dim tbl As Integer
        Dim HasToRead As Boolean
        Dim nextindxtobestored As Integer
        Dim tblstr() As String
        Dim strtagindx As Integer
        Dim keywd As String
        Dim elmtcntr As Integer
        Dim tblDescrip As String
        Dim tblindx As Integer
        Dim mxrows As Integer
        Dim lastindxstored As Integer

        ' The split ignores case, so <table also cuts; element 0 is the text before the first
        ' table, and an empty string gives tagindx -1 so no section is searched.
        tblstr = Split(strHTML, "<TABLE", , CompareMethod.Text)
        If strHTML = "" Then
            tagindx = -1
        Else
            tagindx = UBound(tblstr)
        End If
        For tblrow = 0 To MsfgSource.Rows - 1
            mxrows = msfgDest.Rows
            elmtcntr = 0
            MsfgSource.set_TextMatrix(tblrow, 5, msfgDest.Rows) 'store the start row for the table in Form26AS format
            TblColVal = MsfgSource.get_TextMatrix(tblrow, 4)
            keywd = MsfgSource.get_TextMatrix(tblrow, 0) 'get the token name
            ' COUNT selects the nth section containing the token, and 0 or a non-numeric value
            ' takes the first; for example COUNT=2 with the token in sections 1 and 3 reads
            ' section 3.
            nextindxtobestored = Val(getArgColVal("COUNT", TblColVal))
            HasToRead = False
            For tbl = 0 To tagindx
                tblDescrip = InStr(1, tblstr(tbl), keywd, CompareMethod.Text) 'find the token name
                If tblDescrip > 0 Then
                    elmtcntr = elmtcntr + 1
                    If Val(CStr(nextindxtobestored)) = 0 Or elmtcntr = Val(CStr(nextindxtobestored)) Then
                        HasToRead = True
                        ' Exit For leaves tbl on the chosen section, which the read below indexes.
                        Exit For
                    End If
                End If
            Next tbl
            If HasToRead Then
                ' At least one <TABLE marker is required; without one the whole HTML is a single
                ' section and nothing is read.
                If tagindx > 0 Then
                    If tblstr(tbl) <> "" Then 'tblstr(tbl) holds the table section necessary to strip data, because the first search results in misllandeous string manipulation
                        tblindx = Val(read(msfgDest, "TABLE", tblstr(tbl), keywd, replaceHTMLtags, readTH))
                        If tblindx > 0 Then
                            ' mxrows is the row count from before read, so it addresses the first
                            ' row this read added; that row gets read's result minus one in column
                            ' 1.
                            msfgDest.set_TextMatrix(mxrows, 1, CStr(tblindx - 1))
                        End If
                        lastindxstored = msfgDest.Rows - 1
                        MsfgSource.set_TextMatrix(tblrow, 6, lastindxstored)
                    End If
                End If
            End If
        Next
        Exit Sub
ErrHandler:
        ' Any error ends the loop, so the remaining source rows are not processed; the error is
        ' only logged.
        msglog(Err.Description & Space(TokenStatistics) & "FrmEret_readHTML", False, True)
    End Sub
	
	'Replace the remaining html tags if there are no more values
	Public Function removeHTMLAttributes(ByRef HTMLstr As String, ByRef HTMLtag As String) As String
		On Error GoTo ErrHandler
		Dim indx As Integer
		Dim Htmlstrval As String
		Dim sindx As Integer
		Dim closetandate As String
		
		' Built before the prefix is added; because HTMLtag is ByRef, the caller's variable keeps
		' the "<" prefix afterwards.
		closetandate = "</" & HTMLtag & ">"
		HTMLtag = "<" & HTMLtag
		
		Do
			sindx = InStr(1, HTMLstr, HTMLtag, CompareMethod.Text)
			If sindx > 0 Then
				indx = InStr(sindx, HTMLstr, ">")
				' Takes the whole opening tag with its attributes, so "<td class=x>5</td>" with
				' tag td ends as "5"; if no ">" follows, Mid gets a negative length and the
				' handler logs the error.
				Htmlstrval = Mid(HTMLstr, sindx, indx - sindx + 1)
				
				' Every identical copy is removed at once, and tags with different attributes are
				' handled on later passes; each pass removes the tag it found, so the loop ends.
				HTMLstr = Replace(HTMLstr, Htmlstrval, "", 1, -1, CompareMethod.Text)
				HTMLstr = Trim(Replace(HTMLstr, closetandate, "", 1, -1, CompareMethod.Text))
			Else
				Exit Do
			End If
		Loop 
		
		removeHTMLAttributes = HTMLstr
		Exit Function
ErrHandler: 
		msglog(Err.Description & Space(TokenStatistics) & "removeHTMLAttributes", False, True)
	End Function
	
	''' <summary>
	''' Names and values pair by position; a name without a matching value raises an index error
	''' that the handler logs. The return value is never assigned.
	''' </summary>
	Public Function splitValuesAndInsertToEfilingTable(ByVal colnames As String, ByVal colValues As String, ByVal rs_efiling As ADODB.Recordset, ByVal ackNo As String, ByRef prevAckNoStr As String, ByVal tblName As String, Optional ByRef msfgprocessingstatus1 As Object = Nothing) As Object
		Dim columnNames() As String
		Dim upBound As Integer
		Dim indx As Integer
		Dim uprBound As Integer
		Dim tempVal As String
		Dim status As String
		Dim rowIndx As Integer
		Dim columnValues() As String
		Dim TempColName As String
		Dim cur_row As Integer
		On Error GoTo ErrHandler
		tempVal = ""
		rowIndx = - 1
		columnNames = Split(colnames, "|")
		If colnames = "" Then
			upBound = - 1
		Else
			upBound = UBound(columnNames)
		End If
		columnValues = Split(colValues, "|")
		If colValues = "" Then
			uprBound = - 1
		Else
			uprBound = UBound(columnValues)
		End If
1:		If Not(rs_efiling.EOF) Or Not(rs_efiling.BOF) Then
			rs_efiling.MoveFirst()
		End If
2:		rs_efiling.Find("[ACKNO]= '" & ackNo & "'")
3:		If rs_efiling.EOF Then
			'checks if the ack no is repeated; if not is added into the msfgprocessingstatus1 msh grid at the end
			For cur_row = 1 To msfgprocessingstatus1.Rows - 1
				If Trim(msfgprocessingstatus1.get_TextMatrix(cur_row, getcolnum("AckNo", msfgprocessingstatus1, 0, "", False))) = Trim(ackNo) Then
					rowIndx = cur_row
					Exit For
				End If
			Next 
			If rowIndx = - 1 Then
4:				msfgprocessingstatus1.AddItem("")
				status = "ADDNEW"
				rowIndx = msfgprocessingstatus1.Rows - 1
			End If
		Else
			status = "UPDATE"
			For cur_row = 1 To msfgprocessingstatus1.Rows - 1
				' Grid rows are matched by trimmed text when the number is not in the recordset
				' and by numeric value when it is, so "0101" matches "101" only here.
				If Val(Trim(msfgprocessingstatus1.get_TextMatrix(cur_row, getcolnum("AckNo", msfgprocessingstatus1, 0, "", False)))) = Val(Trim(ackNo)) Then
					rowIndx = cur_row
					Exit For
				End If
			Next 
		End If
		' A number found in the recordset but absent from the grid gets no row, so nothing is
		' written.
		If rowIndx = - 1 Then
			Exit Function
		End If
		
		For indx = 0 To upBound
			If Trim(columnNames(indx)) <> "" Then
				If UCase(Trim(columnNames(indx))) = UCase(Trim("Status")) Then
					' prevAckNoStr is a comma-led list such as ",101,205". The first Status for a
					' number replaces the old text. Later ones are appended on a new line after
					' the stored status, taken from the grid when there is no record and from the
					' field otherwise.
					If prevAckNoStr = "" Or InStr(1, prevAckNoStr & ",", "," & ackNo & ",", CompareMethod.Binary) = 0 Then
						prevAckNoStr = prevAckNoStr & "," & ackNo
						tempVal = columnValues(indx)
					Else
						If rs_efiling.EOF Then
							tempVal = msfgprocessingstatus1.get_TextMatrix(rowIndx, getcolnum(columnNames(indx), msfgprocessingstatus1, 0, "", False))
						ElseIf Not IsDbNull(rs_efiling.Fields(columnNames(indx)).Value) Then
							tempVal = rs_efiling.Fields(columnNames(indx)).Value
						End If
						
						tempVal = tempVal & "," & vbLf & columnValues(indx)
					End If
					If Len(tempVal) > 255 Then
						' Over 255 characters, the oldest line, up to the first line feed, is
						' dropped once; if the text is still too long, the cell is left unchanged
						' and a message is logged.
						tempVal = Mid(tempVal, InStr(1, tempVal, vbLf, CompareMethod.Binary) + 1)
						If Len(tempVal) > 255 Then
							TempColName = "Status column update text length is >255 " & Space(TokenStatistics) & "splitValuesAndInsertToEfilingTable"
							msglog(TempColName, False, True)
						Else
							' When the lowest bit of DatabaseType is set, a blank value is written
							' as the text NULL; short Status values skip this substitution.
							If (modFunction2.DatabaseType And 1) <> 1 Or Trim(tempVal) <> "" Then
5:								msfgprocessingstatus1.set_TextMatrix(rowIndx, getcolnum(columnNames(indx), msfgprocessingstatus1, 0, "", False), tempVal)
							Else
6:								msfgprocessingstatus1.set_TextMatrix(rowIndx, getcolnum(columnNames(indx), msfgprocessingstatus1, 0, "", False), "NULL")
							End If
						End If
					Else
7:						msfgprocessingstatus1.set_TextMatrix(rowIndx, getcolnum(columnNames(indx), msfgprocessingstatus1, 0, "", False), tempVal)
					End If
					
				ElseIf UCase(Trim(columnNames(indx))) = UCase(Trim("RecptNo")) Then 
8:					If rs_efiling.EOF OrElse Not IsDbNull(rs_efiling.Fields(columnNames(indx)).Value) Then
						' A receipt number is written only when there is no stored record, or when
						' the stored one is empty or "NA"; a null stored value leaves the grid
						' unchanged.
						If rs_efiling.EOF OrElse rs_efiling.Fields(columnNames(indx)).Value = "" OrElse IsDbNull(rs_efiling.Fields(columnNames(indx)).Value) OrElse Trim(UCase(rs_efiling.Fields(columnNames(indx)).Value)) = "NA" Then
9:							msfgprocessingstatus1.set_TextMatrix(rowIndx, getcolnum(columnNames(indx), msfgprocessingstatus1, 0, "", False), columnValues(indx))
						End If
					End If
					
				Else
10:					If (modFunction2.DatabaseType And 1) <> 1 Or Trim(columnValues(indx)) <> "" Then
11:						msfgprocessingstatus1.set_TextMatrix(rowIndx, getcolnum(columnNames(indx), msfgprocessingstatus1, 0, "", False), columnValues(indx))
					Else
12:						msfgprocessingstatus1.set_TextMatrix(rowIndx, getcolnum(columnNames(indx), msfgprocessingstatus1, 0, "", False), "NULL")
					End If
				End If
			End If
		Next indx
		
		Exit Function
ErrHandler: 
		' Erl gives the last numeric label passed before the error, which shows the failing step.
		msglog(Err.Description & " " & CStr(Erl) & Space(TokenStatistics) & "FrmEret_splitValuesAndInsertToEfilingTable", False, True)
	End Function
	
End Module
