' Grid helpers driven by per-row column lists: column 11 lists a row's input columns, column 15
' their validity codes, column 17 keys a row's child rows, and columns 30 and 32 hold report hide
' formulas and their results. Callers can test whether a row has input, look up a column's
' validity code, colour or clear a row's input cells, and remove a row's child rows.
' deletechildsubwindow chains these in order: remove the child rows, strip the key suffix,
' uncolour and clear the inputs, re-run processformula, then call save_deleted_sw_name and
' setflags_forfile_edit. The private routines evaluate hide formulas and mark output rows within a
' group.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Imports VB6 = Microsoft.VisualBasic.Compatibility
Partial Module modFunction

    ''' <summary>
    ''' Returns True as soon as one listed column above 1 in row rw is non-blank, otherwise False,
    ''' which is also the result after a logged error.
    ''' </summary>
    Public Function isRowhasinput(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rw As Integer) As Boolean
        '@ ===============================================================================
        '@ INPUT CHECK COLUMN --  MEANS THOSE COLUMNS HAVE BE MADE TO INPUT,AFTER PROCESSING 
        '@ ===============================================================================
        On Error GoTo Err_Handler
        Dim MPptr As Integer
        Dim inputstr As String
        ' And binds tighter than Or, so FRMSAL1 always takes the whole column 11 list and FRMFBT
        ' only with FBR; elsewhere only the number after the last comma is checked, so "5,7,9"
        ' checks column 9 alone.
        If UCase(msfg1.FindForm.Name) = "FRMFBT" And special_sw_name = "FBR" Or UCase(msfg1.FindForm.Name) = "FRMSAL1" Then
            inputstr = Trim(msfg1.TextMatrix(rw, 11))
        Else
            inputstr = Mid(msfg1.TextMatrix(rw, 11), InStrRev(msfg1.TextMatrix(rw, 11), ",") + 1)
        End If
        ' The trailing comma lets the loop cut every number, the last included, up to the next
        ' comma, and ends it once the string is used up.
        inputstr = inputstr & ","
        Do While InStr(1, inputstr, ",") > 0
            MPptr = Val(Trim(Mid(inputstr, 1, InStr(1, inputstr, ",") - 1)))
            ' Columns 0 and 1 never count as input.
            If MPptr <= 1 Then GoTo NXT_row
            If Trim(msfg1.TextMatrix(rw, MPptr)) <> "" Then
                isRowhasinput = True
                Exit Function
            End If
NXT_row:
            inputstr = Mid(inputstr, InStr(1, inputstr, ",") + 1)
        Loop
        Exit Function
Err_Handler:
        msglog(Err.Description & Space(10) & "isRowhasinput")
    End Function

    ''' <summary>
    ''' InputCol and inputvalidity are parallel lists: the position of ColNo in InputCol picks the
    ''' entry at the same position of the cut validity string, returned trimmed and uppercased; ""
    ''' when the column is not listed or after a logged error.
    ''' </summary>
    Public Function checkfordatavalidity(ByVal InputCol As String, ByVal inputvalidity As String, Optional ByVal ColNo As Integer = -1) As String
        checkfordatavalidity = ""
        Dim varptr As Integer, tempstr1() As String, tempstr2() As String, tempstr(,) As String, k As Integer
        On Error GoTo Err_Handler
        ' -1 falls back to the global column selection.
        If ColNo = -1 Then ColNo = colsel
        ' In these Excel-import cases the code comes straight from ArrDType by column number,
        ' skipping the list lookup.
        If (flgExcelImport > 0) And (GST_Software = 1 Or (GST_Software = 0 And special_sw_name = "92E")) Then
            If IsArray(ArrDType) Then Return (ArrDType(ColNo))
        End If
        tempstr1 = Split(InputCol, ",")
        ' An empty list gives k = -1, so the loop runs zero times and "" is returned.
        If InputCol = "" Then
            k = -1
        Else
            k = UBound(tempstr1)
        End If
        For varptr = 0 To k
            ' Only the first match is used; for InputCol "4,6" and ColNo 6, varptr 1 selects the
            ' second validity entry.
            If ColNo = Val(tempstr1(varptr)) Then
                tempstr = form_SepCutArgArr("SepCut", ",", "[", "]")
                tempstr2 = str_cut(tempstr, inputvalidity, varptr)
                checkfordatavalidity = UCase(Trim(tempstr2(varptr)))
                Exit For
            End If
        Next
        tempstr = Nothing : tempstr1 = Nothing : tempstr2 = Nothing
        Exit Function
Err_Handler:
        msglog(Err.Description & " checkfordatavalidity ")
    End Function

    ''' <summary>
    ''' Column 17 holds a key followed by "+N"; only when N is a non-zero number are the child rows
    ''' removed and column 17 cut back to the key. Child rows go first because
    ''' delete_childgrid_rows_in_sunbwindow matches them against the full column 17 text. Redraw is
    ''' turned off around each batch of edits and its earlier value restored. A non-numeric N fails
    ''' in CShort and lands in the handler.
    ''' </summary>
    Public Sub deletechildsubwindow(ByRef current_row As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid)
10:     On Error GoTo Err_Handler
20:
30:
40:
50:
60:
70:
80:
90:
100:    Dim lngchildnumber As Integer, strrow17val As String = msfg.TextMatrix(current_row, 17), bolexist As Boolean
110:    If InStr(1, strrow17val, "+") = 0 Then Exit Sub
120:    lngchildnumber = CShort(Mid(Trim(strrow17val), InStr(1, Trim(strrow17val), "+") + 1))
130:    If lngchildnumber = 0 Then Exit Sub
140:    delete_childgrid_rows_in_sunbwindow(current_row, msfg)
150:    msfg.TextMatrix(current_row, 17) = Mid(strrow17val, 1, InStr(1, strrow17val, "+") - 1)
160:    AddToLast100EventsGrid("DCSW")
170:    On Error Resume Next '' AVOIDING THE ERROR 'OBJECT DOESN'T SUPPORT PERPETY OR METHOD 'MSFG.REDRAW'
180:    bolexist = msfg.Redraw
190:    msfg.Redraw = False
200:    inputcells_color_set_or_remove(msfg, current_row, "REMOVE", True)
210:    msfg.Redraw = bolexist
220:    On Error GoTo Err_Handler
230:    rowsel = current_row
240:    On Error Resume Next '' AVOIDING THE ERROR 'OBJECT DOESN'T SUPPORT PERPETY OR METHOD 'MSFG.REDRAW'
250:    bolexist = msfg.Redraw
260:    msfg.Redraw = False
270:    Processformula_calledproc = "deletechildsubwindow"
280:    processformula(msfg, rowsel)
290:    AddToLast100EventsGrid("DCSW2")
300:    Processformula_calledproc = ""
310:    msfg.Redraw = bolexist
320:    On Error GoTo Err_Handler
330:    save_deleted_sw_name(current_row, msfg)
340:    setflags_forfile_edit(False)
350:    Exit Sub
' Logs the selected sub-column, row, column 17 text and Erl, the numbered line that failed.
Err_Handler:
360:    SpecialErrorMsgLog(Err.Description, "deletechildsubwindow", "ColNumber=" & colselsub & " current_row:" & current_row & " rowsubval:" & strrow17val & ",Erl=" & Erl(), msfg)
    End Sub

    ''' <summary>
    ''' Child rows are those whose column 0 equals the parent's trimmed column 17. Scanning upward
    ''' from the last row, it counts the first contiguous run of matches and stops at the first
    ''' non-match after it, so only that bottom-most run is removed; firstrecord ends as the run's
    ''' top row.
    ''' </summary>
    Public Sub delete_childgrid_rows_in_sunbwindow(ByRef current_row As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid)
        Dim lngnum As Integer, i As Integer, firstrecord As String, bol1stMatGridRow As Boolean
        On Error GoTo Err_Handler
        Dim strsubrow As String
        lngnum = 0
        firstrecord = ""
        strsubrow = Trim(msfg.TextMatrix(current_row, 17))
        For i = (msfg.Rows - 1) To 1 Step -1
            If msfg.TextMatrix(i, 0) = strsubrow Then
                firstrecord = i
                lngnum = lngnum + 1
                bol1stMatGridRow = True
            Else
                If bol1stMatGridRow = True Then Exit For '' EXIT FOR WHEN ACTUAL RECORDS COMPLETED
            End If
        Next i
        ' ChkRemovalRow sees the top row once, before anything is removed.
        If lngnum >= 1 Then ChkRemovalRow(msfg, firstrecord, "delete_childgrid_rows_in_sunbwindow")
        ' Each RemoveItem shifts later rows up, so removing the same index lngnum times deletes
        ' the run: matches at rows 8 to 10 give three removals of row 8.
        For i = 1 To lngnum
            msfg.RemoveItem(firstrecord)
        Next i
        Exit Sub
Err_Handler:
        msglog(Err.Description & Space(10) & "delete_childgrid_rows_in_sunbwindow")
    End Sub

    ''' <summary>
    ''' Walks the same column list as isRowhasinput, selecting each cell through Row and Col so
    ''' CellBackColor and Text act on it. Any mode other than REMOVE paints listed columns above 1
    ''' with the sub-window colour; REMOVE whitens them and, with del_dataAlso, clears their text.
    ''' processformula then runs for the row unless form_loading is True.
    ''' </summary>
    Public Sub inputcells_color_set_or_remove(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef rw As Integer, ByRef SET_REMOVE As String, ByRef del_dataAlso As Boolean, Optional ByRef form_loading As Boolean = False)
        On Error GoTo Err_Handler
        Dim MPptr As Integer
        Dim ind_bp As Boolean
        Dim strvalid As String, iostr As String
        Dim inputstr2 As String
        iostr = ""
        If UCase(msfg.FindForm.Name) = "FRMFBT" And special_sw_name = "FBR" Or UCase(msfg.FindForm.Name) = "FRMSAL1" Then
            inputstr2 = Trim(msfg.TextMatrix(rw, 11))
        Else
            inputstr2 = Mid(msfg.TextMatrix(rw, 11), InStrRev(msfg.TextMatrix(rw, 11), ",") + 1)
        End If
        ' SET_REMOVE is ByRef, so the caller's variable is uppercased as well.
        SET_REMOVE = UCase(SET_REMOVE)
        ' no_rwcl_chg is 1 only while cells are selected and edited, and is reset on both the
        ' normal and the error path.
        no_rwcl_chg = 1
        inputstr2 = inputstr2 & ","
        msfg.Row = rw
        Do While InStr(1, inputstr2, ",") > 0
            MPptr = Val(Trim(Mid(inputstr2, 1, InStr(1, inputstr2, ",") - 1)))
            ind_bp = True

            ' CHK IF IT IS I CELL
            If IsIOCell(msfg, rw, MPptr, iostr) = True Then
                ' An I/O cell of a type other than "I" keeps its data when the row is cleared.
                If iostr <> "I" Then ind_bp = False
            End If

            If MPptr > 1 Then
                msfg.Col = MPptr
                If SET_REMOVE = "REMOVE" Then
                    strvalid = checkfordatavalidity(Trim(msfg.TextMatrix(rw, 11)), msfg.TextMatrix(rw, 15), msfg.Col)
                    ' Cells whose validity code starts with L or W, and I/O cells, keep their
                    ' background.
                    If Mid(strvalid, 1, 1) <> "L" And Mid(strvalid, 1, 1) <> "W" And IsIOCell(msfg, rw, MPptr) = False Then
                        msfg.CellBackColor = Color.White
                    End If

                    '  MAKE EMPTY WHEN GROUP IS DELETED
                    If del_dataAlso = True And ind_bp = True Then
                        msfg.Text = ""
                    End If
                Else
                    msfg.CellBackColor = ColorTranslator.FromOle(subwindowcreatdedindication)
                End If
            ElseIf MPptr = 1 Then
                If del_dataAlso = True Then
                    ' Column 1 is cut back to its first colon, so "Item: abc" becomes "Item:";
                    ' FRMSAL1 keeps it whole.
                    If InStr(1, msfg.TextMatrix(rw, 1), ":") > 0 Then
                        If UCase(Trim(msfg.FindForm.Name)) <> "FRMSAL1" Then
                            msfg.TextMatrix(rw, 1) = Mid(msfg.TextMatrix(rw, 1), 1, InStr(1, msfg.TextMatrix(rw, 1), ":"))
                        End If
                    End If
                End If
            End If
            inputstr2 = Mid(inputstr2, InStr(1, inputstr2, ",") + 1)
        Loop
        no_rwcl_chg = 0
        If form_loading = False Then processformula(msfg, rw)
        Exit Sub
Err_Handler:
        msglog(Err.Description & Space(10) & "inputcells_color_set_or_remove")
        no_rwcl_chg = 0
    End Sub
    ''' <summary>
    ''' Column 30 holds backslash-separated formulas; each one not empty or "-" is evaluated with
    ''' frow set to the row, and column 32 is rebuilt: "HIDE" sets it and ends the row, "UNHIDE"
    ''' clears what was built, other results are appended after a backslash, with "-" taken as
    ''' empty.
    ''' </summary>
    Private Sub hiderowsinreports(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal hstart As Integer, ByVal hend As Integer)
        Dim strr As String, inputstr As String, strformula As String
        On Error GoTo Err_Handler
        Dim stpos1 As Integer, n As Integer, d1 As Integer, l As Integer, k As Integer, lenstr As Integer
        For n = hstart To hend
            stpos1 = 1
            ' The leading backslash lets every segment be read as the text between one backslash
            ' and the next.
            inputstr = "\" & Trim(msfg1.TextMatrix(n, 30))
            msfg1.TextMatrix(n, 32) = ""
            lenstr = Len(inputstr)
            d1 = 1
            For l = stpos1 To lenstr
                d1 = InStr(d1, inputstr, "\")
                k = InStr(d1 + 1, inputstr, "\")
                ' With no later backslash the segment runs to the end of the string.
                If k = 0 Then k = lenstr + 1
                strr = Trim(Mid(inputstr, d1 + 1, k - (d1 + 1)))
                strformula = ""
                If strr <> "" And strr <> "-" Then
                    frow = n
                    strformula = get_result_from_formula(msfg1, strr)
                    If Trim(strformula) = "-" Then strformula = ""
                    Select Case UCase(strformula)
                        Case "HIDE"
                            msfg1.TextMatrix(n, 32) = "HIDE"
                            Exit For
                        Case "UNHIDE"
                            msfg1.TextMatrix(n, 32) = ""
                        Case Else
                            msfg1.TextMatrix(n, 32) = msfg1.TextMatrix(n, 32) & "\" & strformula
                    End Select
                End If
                If k = 0 Then Exit For
                ' Setting l to k - 1 makes the For step land on the next backslash; for "\A\B"
                ' segment A is read, then B, and the loop ends once l passes the length.
                stpos1 = k - 1
                l = stpos1
                d1 = l + 1
            Next
        Next
        Exit Sub
Err_Handler:
        msglog(Err.Description & " hiderowsinreports ")
    End Sub

    ''' <summary>
    ''' strcondition is "pattern,column" with a "*" in the pattern; "LIST" returns 0. The anchor is
    ''' the last row whose column 14 equals the pattern, found upward from the end of the run of
    ''' rows from row whose column 8 starts with the same digit. Rows above it sharing the text
    ''' before "*" get the given column cleared and any "+" marker in column 26 removed.
    ''' </summary>
    Private Function showoutputrow(ByVal strcondition As String, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer) As Integer
        Dim inputstr As String
        Dim outputstr As String
        Dim newrw As Integer
        Dim temprow As Integer
        Dim newcl As Integer
        Dim foundrw As Integer
        Dim formulacellno As Integer
        Dim foundgr As Boolean
        Dim stpos As Integer
        On Error GoTo Err_Handler
        If UCase(strcondition) = "LIST" Then Exit Function
        inputstr = Trim(Mid(strcondition, 1, InStr(1, strcondition, ",") - 1))
        Dim iGroupNo As Integer, lowrw As Integer, iGroup As Integer
        iGroup = Val(Trim(Mid(msfg1.TextMatrix(row, 8), 1, 1)))
        For lowrw = row To msfg1.Rows - 1
            iGroupNo = Val(Trim(Mid(msfg1.TextMatrix(lowrw, 8), 1, 1)))
            If iGroup <> iGroupNo Then Exit For
        Next
        ' The loop leaves lowrw one past the group, so stepping back gives its last row.
        lowrw = lowrw - 1
        For newrw = lowrw To 0 Step -1
            If Trim(msfg1.TextMatrix(newrw, 14)) = inputstr Then Exit For
        Next
        newcl = Val(Trim(Mid(strcondition, InStr(1, strcondition, ",") + 1)))
        ' For pattern "3.2*", stpos is 3, and rows whose column 14 starts with "3.2" form the
        ' block.
        stpos = InStr(1, inputstr, "*") - 1
        For temprow = newrw To 0 Step -1
            If Mid(inputstr, 1, stpos) <> Trim(Mid(msfg1.TextMatrix(temprow, 14), 1, stpos)) Then
                Exit For
            Else
                msfg1.TextMatrix(temprow, newcl) = ""
                If InStr(1, msfg1.TextMatrix(temprow, 26), "+") > 0 Then msfg1.TextMatrix(temprow, 26) = ""
            End If
        Next
        foundrw = temprow
        foundgr = True
        ' Upward from the anchor, the first row whose last input (column 11) or output (column 12)
        ' column holds a value is returned and marked in column 26.
        For temprow = newrw To foundrw Step -1
            ' Reaching the row above the block means none had a value, so 0 is returned with no
            ' marker.
            If temprow = foundrw Then
                temprow = 0
                foundgr = False
                Exit For
            End If
            inputstr = Trim(msfg1.TextMatrix(temprow, 11))
            outputstr = Trim(msfg1.TextMatrix(temprow, 12))
            If (inputstr <> "" And inputstr <> "-") Or (outputstr <> "" And outputstr <> "-") Then
                formulacellno = Val(Trim(Mid(inputstr, InStrRev(inputstr, ",") + 1)))
                If formulacellno > 0 And Trim(msfg1.TextMatrix(temprow, formulacellno)) <> "" Then Exit For
                formulacellno = Val(Trim(Mid(outputstr, InStrRev(outputstr, ",") + 1)))
                If formulacellno > 0 And Trim(msfg1.TextMatrix(temprow, formulacellno)) <> "" Then Exit For
            Else
                ' A row with neither list ends the search and is returned as it stands.
                Exit For
            End If
        Next
        If foundgr = True Then
            If formulacellno > 0 Then
                ' Starting the search at the last character tests whether strcondition ends with a
                ' comma; if so the next column is marked too, giving "5A+,6A+" for column 5.
                If InStr(Len(strcondition), strcondition, ",") > 0 Then
                    msfg1.TextMatrix(temprow, 26) = formulacellno & "A+," & formulacellno + 1 & "A+"
                Else
                    msfg1.TextMatrix(temprow, 26) = formulacellno & "A+"
                End If
            End If
        End If
        Return temprow
Err_Handler:
        ' After logging, the function returns 0.
        msglog(Err.Description & " showoutputrow ")
    End Function
End Module
