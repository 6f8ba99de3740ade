' Moves rows from a Tally-import grid into a GST Excel worksheet and supplies helpers that the
' import relies on. stateval takes a state code from the tax amounts and GSTIN in the grid's last
' row. gettallyexcelcolindexs reads column indices out of delimited mapping strings.
' Tallygrid_to_GSTexcel builds a temporary grid ordered by the sheet's header row and pastes it
' through the clipboard. color_nonimportedcells highlights listed cells. All of them read shared
' form state (frmmain controls, IsTallyImport), and the temporary grid is loaded into the
' frmmain.MsfgInter control array, so it must be unloaded on every exit path.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.SqlClient
Imports ADODB
Imports Microsoft
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Partial Module modFunction3

    'Purpose : Function to get State Code based on State Code/Name/GSTIN validation   
    'Inputs  : buyer or supplier information

    Public Function stateval(ByVal msfgTally As AxwingridCAERPV1.Axwingrid, ByVal GSTINCol As Integer, ByVal sgstcol As Integer, ByVal cgstcol As Integer, ByVal igstcol As Integer) As String
        ' Only the grid's last row (Rows - 1) is examined. A column argument of -1 means that
        ' column is absent, and every check on it is skipped. The result stays "" unless a state
        ' code is found and Validate_StateCode accepts it with a non-blank suppgststr. Errors are
        ' logged and also leave "".
        On Error GoTo Errhand

        Dim gststr As String
        Dim inputval As String
        Dim FoundState As Boolean
        Dim i As Integer

        'just added
        Dim suppgststr As String = ""
        Dim statechecking As String
        Dim suppstate As String
        stateval = ""
        FoundState = False
        gststr = ""
        'newly added in Tally_excel
        If IsTallyImport = 2 Or IsTallyImport = 3 Then
            ' In modes 2 and 3, if CGST or SGST is non-zero and the GSTIN prefix differs from the
            ' first two characters of frmmain.txtname(TokenRestrictedSids), the GSTIN's prefix is
            ' used. The comparison goes through Val, so "07" and "7" count as equal.
            If Not Val(CStr(cgstcol)) = -1 And Not Val(CStr(sgstcol)) = -1 Then
                If Val(Trim(msfgTally.get_TextMatrix(msfgTally.Rows - 1, cgstcol))) <> 0 Or Val(Trim(msfgTally.get_TextMatrix(msfgTally.Rows - 1, sgstcol))) <> 0 Then
                    If Not Val(CStr(GSTINCol)) = -1 Then
                        If Val(Mid(msfgTally.get_TextMatrix(msfgTally.Rows - 1, GSTINCol), 1, 2)) <> Val(Mid(frmmain.txtname(TokenRestrictedSids).Text, 1, 2)) Then
                            gststr = msfgTally.get_TextMatrix(msfgTally.Rows - 1, GSTINCol)
                            gststr = Mid(gststr, 1, 2)
                            FoundState = True
                        End If
                    End If
                End If
                ' Otherwise the own prefix is used. The exception is a GSTIN with the same prefix
                ' plus a non-zero IGST, which exits with "", e.g. both prefixes "27" with IGST
                ' 180.
                If FoundState = False Then
                    If Not Val(CStr(GSTINCol)) = -1 Then
                        If Val(Mid(msfgTally.get_TextMatrix(msfgTally.Rows - 1, GSTINCol), 1, 2)) = Val(Mid(frmmain.txtname(TokenRestrictedSids).Text, 1, 2)) Then
                            If Not Val(CStr(igstcol)) = -1 Then
                                If Val(Trim(msfgTally.get_TextMatrix(msfgTally.Rows - 1, igstcol))) <> 0 Then
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                    gststr = Mid(frmmain.txtname(TokenRestrictedSids).Text, 1, 2)
                    FoundState = True
                End If
            End If
        End If
        'newly added in Tally_excel
        If IsTallyImport = 1 Then
            If Not Val(CStr(cgstcol)) = -1 And Not Val(CStr(sgstcol)) = -1 Then
                If Val(Trim(msfgTally.get_TextMatrix(msfgTally.Rows - 1, cgstcol))) <> 0 Or Val(Trim(msfgTally.get_TextMatrix(msfgTally.Rows - 1, sgstcol))) <> 0 Then
                    gststr = Mid(frmmain.txtname(TokenRestrictedSids).Text, 1, 2)
                    FoundState = True
                End If
            End If
            If FoundState = False Then
                If Not Val(CStr(GSTINCol)) = -1 Then
                    gststr = msfgTally.get_TextMatrix(msfgTally.Rows - 1, GSTINCol)
                    gststr = Mid(gststr, 1, 2)
                    If IsNumeric(gststr) = True Then
                        FoundState = True
                    End If
                End If
            End If

            ' A found state is dropped when IGST is non-zero and the non-zero own prefix equals
            ' the GSTIN's leading number cut to two characters, e.g. "27ABC…" gives Val 27, which
            ' matches "27".
            If FoundState Then
                If Not Val(CStr(igstcol)) = -1 Then
                    If Val(Trim(msfgTally.get_TextMatrix(msfgTally.Rows - 1, igstcol))) <> 0 Then
                        If Not Val(CStr(GSTINCol)) = -1 Then
                            statechecking = Mid(frmmain.txtname(TokenRestrictedSids).Text, 1, 2)
                            If Val(statechecking) <> 0 Then
                                If Val(statechecking) = Mid(Val(msfgTally.get_TextMatrix(msfgTally.Rows - 1, GSTINCol)), 1, 2) Then
                                    FoundState = False
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If FoundState Then
            If Validate_StateCode(gststr, suppgststr) = True Then
                'In normal scenario, we return state name.
                If Trim(suppgststr) <> "" Then
                    Return suppgststr
                End If
            End If
        End If
        Exit Function
Errhand:
        msglog(Err.Description & Space(TokenStatistics) & "stateval", False, True)
    End Function

    ''' <summary>
    ''' argstr1 holds entries split by sep1, and each entry holds fields split by sep2. The result
    ''' is field 3 of the matching entries.
    ''' </summary>
    Public Function gettallyexcelcolindexs(ByVal ValueStr As String, ByVal argstr1 As String, ByVal sep1 As String, ByVal sep2 As String, ByVal repeatflag As Boolean, Optional ByVal gettaxrate As Boolean = False, Optional ByRef RoundOffFlag As Boolean = False) As String

        On Error GoTo Errhand
        Dim TempArr() As String
        Dim UpperBnd As Integer
        Dim TempArr1() As String
        Dim UpperBnd1 As Integer
        Dim j As Integer 'loop variable
        Dim strout As String
        Dim i As Integer
        strout = ""
        TempArr = Split(argstr1, sep1)
        ' An empty argstr1 gives a bound of -1, so the loop is skipped and "" is returned.
        If argstr1 = vbNullString Then
            UpperBnd = -1
        Else
            UpperBnd = UBound((TempArr))
        End If
        For i = LBound((TempArr)) To UpperBnd
            If Trim(TempArr(i)) <> "" Then
                If RoundOffFlag = True Then
                    ' In RoundOffFlag mode, ValueStr must appear as an inner field, bounded by
                    ' sep2 on both sides and not at the start. Field 3 of the first such entry is
                    ' returned, and repeatflag and gettaxrate are ignored.
                    If InStr(1, TempArr(i), sep2 & ValueStr & sep2, CompareMethod.Text) > 1 Then
                        TempArr1 = Split(TempArr(i), sep2)
                        If TempArr(i) = vbNullString Then
                            UpperBnd1 = -1
                        Else
                            UpperBnd1 = UBound((TempArr1))
                        End If
                        strout = TempArr1(3)
                        Exit For
                    End If
                Else
                    ' Wrapping the entry in sep2 means a hit at position 1 only when ValueStr
                    ' equals the first field, ignoring case. E.g. sep2 "|", entry "IGST|18|x|7",
                    ' ValueStr "IGST" gives "7", while an entry starting "IGSTX|" does not match.
                    If InStr(1, sep2 & TempArr(i) & sep2, sep2 & ValueStr & sep2, CompareMethod.Text) = 1 Then
                        TempArr1 = Split(TempArr(i), sep2)
                        If TempArr(i) = vbNullString Then
                            UpperBnd1 = -1
                        Else
                            UpperBnd1 = UBound((TempArr1))
                        End If
                        ' gettaxrate yields "column##rate", e.g. "7##18", and skips entries whose
                        ' rate field is NA. When repeatflag is True, every match is joined with
                        ' "~!~"; otherwise the first match ends the loop.
                        If gettaxrate = True Then
                            If UCase(Trim(TempArr1(1))) <> "NA" Then
                                If Trim(strout) = "" Then
                                    strout = TempArr1(3) & "##" & TempArr1(1)
                                Else
                                    strout = strout & "~!~" & TempArr1(3) & "##" & TempArr1(1)
                                End If
                            End If
                        Else
                            If Trim(strout) = "" Then
                                strout = TempArr1(3)
                            Else
                                strout = strout & "~!~" & TempArr1(3)
                            End If
                        End If
                        If repeatflag = False Then Exit For
                    End If
                End If
            End If
        Next
        gettallyexcelcolindexs = strout
        TempArr1 = Nothing
        TempArr = Nothing
        Exit Function
' An entry with fewer than four sep2 fields raises an index error, which is logged, and the
' function returns without assigning a result.
Errhand:
        msglog(Err.Description & Space(TokenStatistics) & "gettallyexcelcolindexs", False, True)
    End Function

    Public Sub Tallygrid_to_GSTexcel(ByVal Gridindex As Integer, ByRef GSTsheet As Object)
        On Error GoTo Errhand
        Dim copystr As String
        Dim invcolindex As Integer
        Dim i As Integer
        Dim xx As Object
        Dim j As Integer
        Dim looprow As Integer
        Dim datestr As String
        Dim invdatestr As String
        Dim datstrarr() As String
        Dim k As Integer
        Dim datecolindex As Integer
        Dim exfound As Boolean
        Dim jkm As Integer
        Dim loopcnt As Integer
        'back up for Tally_Excel
        Dim ExlRngval As String
        copystr = ""
        ' Cell (1,3) holds the first data row, and the header row sits two rows above it, e.g. 10
        ' gives header row 8.
        invcolindex = CInt(Val(GSTsheet.Cells(1, 3).value) - 2)
        ' Searching for "*" backwards from column A wraps to the rightmost non-empty header cell,
        ' and that cell's column bounds the copy range.
        datecolindex = GSTsheet.rows(invcolindex).find(What:="*", After:=GSTsheet.Range("A" & invcolindex), LookAt:=CByte(2), LookIn:=-4123, SearchOrder:=CByte(2), SearchDirection:=CByte(2), MatchCase:=False).Column
        xx = GSTsheet.Range(GSTsheet.Cells(invcolindex, 1), GSTsheet.Cells(invcolindex, datecolindex))
        ' The new grid takes the next free control-array index. It is unloaded after the paste, on
        ' each early exit and in the error handler.
        i = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(i)
        frmmain.MsfgInter(i).Name = getArrayGridname(frmmain.MsfgInter(i).Name, i)
        ' Matching the source row count keeps rows aligned one-to-one.
        frmmain.MsfgInter(i).Rows = frmmain.MsfgInter(Gridindex).Rows
        ' The count spans every header column up to the last non-empty one.
        frmmain.MsfgInter(i).Cols = xx.columns.count
        'grid working tally copy to Tallymsfg
        For j = 0 To frmmain.MsfgInter(i).Cols - 1
            ' The sheet's header order decides the column order. A header matches the first grid
            ' column whose row-0 text equals it after trimming, ignoring case.
            ExlRngval = GSTsheet.Cells(invcolindex, j + 1).value
            exfound = False
            For jkm = 0 To frmmain.MsfgInter(Gridindex).Cols - 1
                If UCase(Trim(frmmain.MsfgInter(Gridindex).get_TextMatrix(0, jkm))) = UCase(Trim(ExlRngval)) Then
                    exfound = True
                    If UCase(Trim(ExlRngval)) = "INVOICE DATE" Then
                        frmmain.MsfgInter(i).set_TextMatrix(0, j, frmmain.MsfgInter(Gridindex).get_TextMatrix(0, jkm))
                        ' For invoice dates, only data rows are normalised. Text from the first
                        ' space onward is dropped before datevalidity runs, and blank dates stay
                        ' empty.
                        For k = 1 To frmmain.MsfgInter(Gridindex).Rows - 1
                            invdatestr = Trim(frmmain.MsfgInter(Gridindex).get_TextMatrix(k, jkm))
                            If Not invdatestr = "" Then
                                'datecheck
                                loopcnt = InStr(1, invdatestr, " ", CompareMethod.Binary)
                                If loopcnt > 0 Then
                                    invdatestr = Mid(invdatestr, 1, loopcnt - 1)
                                End If
                                frmmain.MsfgInter(i).set_TextMatrix(k, j, datevalidity(invdatestr, 0, 0))
                            End If
                        Next
                    Else
                        For k = 0 To frmmain.MsfgInter(Gridindex).Rows - 1
                            frmmain.MsfgInter(i).set_TextMatrix(k, j, frmmain.MsfgInter(Gridindex).get_TextMatrix(k, jkm))
                        Next
                    End If
                    Exit For
                End If
            Next
            ' A sheet header with no matching grid column keeps its own text, and its data cells
            ' stay blank, so that pasted column is empty.
            If exfound = False Then
                frmmain.MsfgInter(i).set_TextMatrix(0, j, ExlRngval)
            End If
        Next
        datestr = ""
        ' Row 0 is skipped, so only data rows are pasted and the sheet's header row is untouched.
        ' Each row's trailing tab becomes CrLf. Text over 3000 characters is moved into datestr in
        ' pieces, giving the same result as one long string.
        For k = 1 To frmmain.MsfgInter(i).Rows - 1
            For j = 0 To frmmain.MsfgInter(i).Cols - 1
                copystr = copystr & frmmain.MsfgInter(i).get_TextMatrix(k, j) & vbTab
            Next
            copystr = Mid(copystr, 1, Len(copystr) - 1) & vbCrLf
            If Len(copystr) > 3000 Then
                datestr = datestr & copystr
                copystr = ""
            End If
        Next
        If Not Trim(copystr) = "" Then datestr = datestr & copystr
        ' Nothing is pasted when the grid has only a header row. Otherwise the paste lands at
        ' column A of the data start row read from cell (1,3).
        If Not datestr = "" Then
            If CommonObj.SetClipboardText(datestr) = False Then frmmain.MsfgInter.Unload(i) : Exit Sub
            GSTsheet.Activate()
            'Tally_Excel (paste based inv row into document)
            If PasteSpecial_Retry(GSTsheet, GSTsheet.Range("A" & GSTsheet.Cells(1, 3).value), Nothing, 0, 0, "") = False Then frmmain.MsfgInter.Unload(i) : Exit Sub
        End If
        datestr = ""
        My.Computer.Clipboard.Clear()
        ' The temporary grid is removed after a successful paste. The early exits above also
        ' remove it.
        frmmain.MsfgInter.Unload(i)
        Exit Sub
Errhand:
        msglog(Err.Description & Space(TokenStatistics) & "Tallygrid_to_GSTexcel", False, True)
        ' i is still 0 if the error came before the grid was loaded. The guard keeps an existing
        ' grid at index 0 from being unloaded.
        If i > 0 AndAlso i <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(i)
    End Sub

    Private Sub color_nonimportedcells(ByVal rowindexs As String, ByVal colindexs As String, ByVal xlSH As Object)
        ' Row and column indices are "||"-separated, and every non-blank cell at each row × column
        ' pair is coloured 65535. Columns are zero-based grid indices, so adding 1 gives the sheet
        ' column. Empty strings skip the loops. An entry that does not convert raises an error,
        ' which is logged and stops the remaining cells.
        On Error GoTo Errhand
        Dim rowarr() As String = Split(rowindexs, "||")
        Dim rowup As Integer
        Dim colarr() As String
        Dim colup As Integer
        Dim j As Integer
        Dim k As Integer
        Dim i As Object
        If rowindexs = vbNullString Then
            rowup = -1
        Else
            rowup = UBound((rowarr))
        End If
        colarr = Split(colindexs, "||")
        If colindexs = vbNullString Then
            colup = -1
        Else
            colup = UBound((colarr))
        End If
        For i = LBound((rowarr)) To rowup
            For j = LBound((colarr)) To colup
                If Trim(xlSH.Cells(Val(rowarr(i)), Val(CStr(CDbl(colarr(j)) + 1))).value) <> "" Then
                    xlSH.Cells(Val(rowarr(i)), Val(CStr(CDbl(colarr(j)) + 1))).Interior.color = 65535
                End If
            Next
        Next
        Exit Sub
Errhand:
        msglog(Err.Description & Space(TokenStatistics) & "color_nonimportedcells", False, True)
    End Sub

End Module
