' Copies rows from a grid into a per-year e-filing table, and fills a grid from the rows and cells
' of an HTML table. UpdateEfiling_Table treats grid row 0 as a header and later rows as data. It
' matches each data row to a record of one PAN by acknowledgement number, writes the cells by
' field position, stamps the time and logs the change. read cuts out the markup between the first
' tag and the closing table tag and passes it to fillGrid. fillGrid splits that markup on body,
' row and cell tags and appends one grid row per table row, putting the caller's arg in column 0.
Option Strict Off
Option Explicit On

Partial Module modFunction3

    Public Sub UpdateEfiling_Table(ByVal msfg As Object, ByVal sYear As String, ByVal usr_name As String)
        On Error GoTo vberrorhandler
        Dim i As Integer
        Dim j As Integer
        Dim cmdtype As String
        Dim strPan As String
        Dim strwhere As String
        Dim strSQL As String
        Dim rsEfiling As ADODB.Recordset
        Dim table_name As String
        Dim strFields As String = ""
        Dim bFieldsBuilt As Boolean = False

        If msfg.rows = 0 Then Exit Sub
        ' Builds the table name from the year string, e.g. "2023-2024" gives "23" and "24", so
        ' "Efiling2324".
        table_name = "Efiling" & Mid(sYear, 3, 2) & Mid(sYear, 8)
        rsEfiling = New ADODB.Recordset

4:
        ' Selects only the records of one PAN, rebuilt from usr_name as three space-separated
        ' upper-case pieces, with apostrophes doubled so the literal stays intact.
        strSQL = "select * from [" & table_name & "] where [PAN]='" & Replace(UCase(Mid(usr_name, 1, 5) & " " & Mid(usr_name, 6, 4) & " " & Mid(usr_name, TokenStatistics, 1)), "'", "''") & "'"
        rsEfiling.CursorLocation = ADODB.CursorLocationEnum.adUseClient
5:
        rsEfiling.Open(strSQL, ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
6:
        If Not rsEfiling.EOF Then rsEfiling.MoveFirst()

        For i = 1 To msfg.rows - 1
            ' Find searches forward from the current record, so each grid row restarts at the
            ' first record; an empty recordset, at both BOF and EOF, is left unmoved.
            If Not (rsEfiling.EOF) Or Not (rsEfiling.BOF) Then rsEfiling.MoveFirst()

            ' A row with a PAN but no acknowledgement number reuses a record whose ACKNO is empty,
            ' and falls back to one whose ACKNO is null.
            If (Trim(msfg.get_TextMatrix(i, getcolnum("ackNo", msfg, 0, "", False))) = "") And (Not (Trim(msfg.get_TextMatrix(i, getcolnum("PAN", msfg, 0, "", False))) = "")) Then
                rsEfiling.Find("[ACKNO]= ''")

                If rsEfiling.EOF Then
                    ' Requery refreshes the set, so records added for earlier grid rows in this
                    ' call are searched as well.
                    rsEfiling.Requery()
                    If Not rsEfiling.EOF Then
                        rsEfiling.MoveFirst()
                        rsEfiling.Find("[ACKNO]= null")
                    End If
                End If
            Else
7:
                ' Otherwise the record with the same acknowledgement number is located; no match
                ' leaves the cursor at EOF.
                rsEfiling.Find("[ACKNO]= '" & msfg.get_TextMatrix(i, getcolnum("ackNo", msfg, 0, "", False)) & "'")
            End If

8:
            ' Key passed to the change log, e.g. ackNo "123" and PAN "X" give "123|X".
            strwhere = Trim(msfg.get_TextMatrix(i, getcolnum("ackNo", msfg, 0, "", False))) & "|" & Trim(msfg.get_TextMatrix(i, getcolnum("PAN", msfg, 0, "", False)))
9:
            strPan = Trim(msfg.get_TextMatrix(i, getcolnum("PAN", msfg, 0, "", False)))
            ' Rows without a PAN are neither saved nor logged.
            If Trim(strPan) <> "" Then
                ' EOF after the search means no record matched, so a new one is added; otherwise
                ' the found record is overwritten.
                If rsEfiling.EOF Then
10:
                    rsEfiling.AddNew()
                    cmdtype = "ADDNEW"
                Else
                    cmdtype = "UPDATE"
                End If

                ' Grid column j is written to recordset field j by position, so the grid's columns
                ' from index 1 must follow the table's field order.
                For j = 1 To msfg.cols - 1
                    ' The field list is built once, from the header row, while the first saved row
                    ' is processed, e.g. "PAN|ACKNO|".
                    If Not bFieldsBuilt Then
                        If Trim(UCase(msfg.get_TextMatrix(0, j))) <> "DATE_TIME" Then
11:
                            strFields = strFields & msfg.get_TextMatrix(0, j) & "|"
                        End If
                    End If
                    ' Blank cells and the literal text NULL become database nulls.
                    If Trim(UCase(msfg.get_TextMatrix(i, j))) = "NULL" Or Trim(msfg.get_TextMatrix(i, j)) = "" Then
20:
                        rsEfiling.Fields(j).Value = DBNull.Value
                    Else
21:
                        rsEfiling.Fields(j).Value = msfg.get_TextMatrix(i, j)
                    End If
                Next
                bFieldsBuilt = True
13:
                ' Set after the loop, so it replaces any value copied from a DATE_TIME column;
                ' that column is also kept out of the logged field list.
                rsEfiling.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
14:
                rsEfiling.Update()
15:
                ' Logging is skipped when the lowest bit of DatabaseType is set.
                If Not ((DatabaseType And 1) = 1) Then
                    Call SaveMisUpdationINUpdationLog(table_name, strwhere, cmdtype, strFields, False, False)
                End If

            End If
        Next i

16:
        rsEfiling.Close()
        rsEfiling = Nothing
        Exit Sub
vberrorhandler:
        ' Logs the message, the last numbered line reached and the routine name, then closes the
        ' recordset through the shared helper.
        msglog(Err.Description & " " & Erl() & Space(TokenStatistics) & "UpdateEfiling_Table", False, True)
        Call close_recordsetcommon(rsEfiling, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Returns one more than the cell count of the widest row added, or 0 if no row had cells; on
    ''' error it logs the message and returns the value reached so far.
    ''' </summary>
    Public Function fillGrid(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByRef tableContent As String, ByRef arg As String, Optional ByRef colnum As Integer = -1, Optional ByRef replaceHTMLtags As Boolean = False, Optional ByRef readTH As Boolean = False) As Integer
        Dim i, j As Integer
        Dim TagIns As String
        Dim k As Integer
        Dim maxcols As Integer = 0
        Dim strRead, seprator, Press As String
        Dim Parts() As String
        Dim HTMLtds() As String
        Dim HTMLcells() As String
        Dim totalCols As Integer
        Dim totalRows As Integer
        Dim thCols As Integer
        Dim DifCols As Boolean

        On Error GoTo PreviousFile_Error1

        ' Closing body and head tags and line breaks are dropped, so splitting on opening tags
        ' leaves only row and cell text.
        strRead = Replace(tableContent, "</TBODY>", "")
        strRead = Replace(strRead, vbCrLf, "")
        strRead = Replace(strRead, "</THEAD>", "", , , CompareMethod.Text)

        Parts = Split(strRead, "<TBODY", , CompareMethod.Text)

        'Counts the max no of cols in the table
        For i = 0 To UBound(Parts)
            If Trim(Parts(i)) <> "" Then
                strRead = Replace(Parts(i), "</TR>", "")
                ' Element 0 holds the text before the first row tag, so rows are read from index
                ' 1.
                HTMLtds = Split(strRead, "<TR", , CompareMethod.Text)
                If strRead = "" Then
                    totalCols = -1
                Else
                    totalCols = UBound(HTMLtds)
                End If
                For j = 1 To totalCols
                    ' With readTH set and header cells present, cells are split on TH instead of
                    ' TD.
                    If readTH Then
                        If InStr(1, strRead, "<TH", CompareMethod.Text) > 0 Then
                            TagIns = "<TH"
                            seprator = "</TH>"
                        Else
                            TagIns = "<TD"
                            seprator = "</TD>"
                        End If
                    Else
                        TagIns = "<TD"
                        seprator = "</TD>"
                    End If

                    ' Drops the rest of the opening TR tag, up to and including its first '>'.
                    strRead = Mid(HTMLtds(j), (InStr(1, HTMLtds(j), ">", CompareMethod.Binary)) + 1)
                    strRead = Replace(strRead, seprator, "", , , CompareMethod.Text)

                    ' HTMLcells(0) is whatever precedes the first cell tag, so cells start at
                    ' index 1 and totalRows holds the cell count.
                    HTMLcells = Split(strRead, TagIns, , CompareMethod.Text)
                    If strRead = "" Then
                        totalRows = -1
                    Else
                        totalRows = UBound(HTMLcells)
                    End If

                    'checks number of cols in the tr against the header; if they differ
                    'the row is not added
                    If TagIns = "<TH" Then
                        thCols = totalRows
                    End If
                    DifCols = True
                    ' Once a header row has set thCols, later rows with a different cell count are
                    ' skipped; before any header is seen, every row is kept.
                    If thCols > 0 Then
                        If thCols <> totalRows Then DifCols = False
                    End If

                    If DifCols = True Then
                        msfgDest.AddItem("")
                        For k = 1 To (totalRows)
                            ' Strips the cell's opening tag and its attributes, up to the first
                            ' '>'.
                            strRead = Mid(HTMLcells(k), (InStr(1, HTMLcells(k), ">", CompareMethod.Binary)) + 1)

                            ' Grows the grid so that column k+1 exists and never shrinks it; cell
                            ' k lands in column k+1, so column 1 stays empty and column 0 holds
                            ' arg.
                            If msfgDest.cols - 1 < k + 2 Then msfgDest.cols = k + 2

                            If replaceHTMLtags = True Then
                                strRead = replaceHTMLtoNormal(strRead)
                                strRead = Trim(Replace(strRead, vbCr, ""))
                                strRead = Trim(Replace(strRead, vbLf, ""))
                                strRead = Trim(Replace(strRead, vbTab, ""))
                            End If
                            Dim StringTitleTh As String
                            Press = strRead
                            StringTitleTh = Press
                            If readTH = True Then
                                ' Takes the first non-blank text between tags. For "<b>Name</b>",
                                ' the text before '<' is blank, so the prefix through '>' is
                                ' dropped, and then "Name" is found before "</b>".
                                While InStr(1, Press, ">", CompareMethod.Binary) > 0
                                    If InStr(1, Press, "<", CompareMethod.Binary) > 0 Then
                                        StringTitleTh = Mid(Press, 1, (InStr(1, Press, "<", CompareMethod.Binary) - 1))
                                    Else
                                        StringTitleTh = Mid(Press, (InStr(1, Press, ">", CompareMethod.Binary)) + 1)
                                    End If

                                    If Trim(StringTitleTh) <> "" Then Exit While
                                    Press = Mid(Press, (InStr(1, Press, ">", CompareMethod.Binary)) + 1)
                                End While
                            End If

                            msfgDest.set_TextMatrix(msfgDest.rows - 1, k + 1, StringTitleTh)
                            msfgDest.set_TextMatrix(msfgDest.rows - 1, 0, arg)

                        Next
                        ' After the loop k equals totalRows+1, so maxcols tracks the widest added
                        ' row plus one.
                        If k > maxcols Then maxcols = totalRows + 1
                    End If

                Next
            Else
                ' An empty piece still adds a row carrying arg, and the grid gets at least one
                ' column.
                msfgDest.AddItem("")
                If msfgDest.cols = 0 Then msfgDest.cols = 1
                msfgDest.set_TextMatrix(msfgDest.rows - 1, 0, arg)
            End If
        Next

        Erase Parts
        Erase HTMLtds
        Erase HTMLcells
        fillGrid = maxcols
        Exit Function

PreviousFile_Error1:
        Dim str As String
        str = Err.Description & Space(TokenStatistics) & "FrmEret_fillGrid"
        Call msglog(str, False, True)
        fillGrid = maxcols
    End Function

    Public Function read(ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByVal strtTag As String, ByVal HTML As String, ByRef arg As String, Optional ByRef replaceHTMLtags As Boolean = False, Optional ByRef readTH As Boolean = False) As String
        Dim strEndTbl As String
        Dim restHTML As String
        Dim startTblTag As String
        Dim StrDummy As String = ""
        'Finds table
        On Error GoTo PreviousFile_Error
        strEndTbl = "</" & strtTag & ">"
        ' Position just past the first '>' in HTML, e.g. 17 for "<TABLE border=1>..."; it is
        ' stored in a String and converted back with CShort.
        restHTML = InStr(1, HTML, ">") + 1
        startTblTag = ("<" & strtTag & ">")

        ' strtTag must be exactly "TABLE"; any other tag, including lower case, returns the empty
        ' string.
        If startTblTag = "<TABLE>" Then
            ' The closing tag is searched case-insensitively, starting from the first '<' at or
            ' after that position.
            If InStr(InStr(CShort(restHTML), HTML, "<"), HTML, strEndTbl, CompareMethod.Text) > 0 Then
                'Finds table starting at restHTML and ending at the closing tag
                Dim tableContent As String
                ' Takes the text from just after the opening tag up to, but not including, the
                ' first closing table tag.
                tableContent = Mid(HTML, restHTML, InStr(CShort(restHTML), HTML, strEndTbl, CompareMethod.Text) - restHTML)
                If tableContent <> "" Then
                    ' fillGrid's column count is returned converted to text.
                    Return fillGrid(msfgDest, tableContent, arg, , replaceHTMLtags, readTH)
                End If
            End If

        End If
        Return StrDummy

PreviousFile_Error:
        Dim str As String
        str = Err.Description & Space(TokenStatistics) & "FrmEret_read"
        Call msglog(str, False, True)
        Return StrDummy
    End Function

End Module
