' Copies cell values from a source grid row into a destination grid row by pairing two
' backslash-separated column lists by position: the new-input list names destination columns and
' the old-input list names the matching source columns. Tokens of the form CHK(n) route a value
' through GetOrPutStr checkbox storage instead of a plain cell, and column numbers above 35 are
' shifted down by 14 for grid access. After each cell write, ChkPrevYearInput decides whether
' ImportedCellMakeInputFinal marks the cell, and formulas can be reprocessed for the row. The
' newer function can also add a row, for example through addrow_form1_yrch, which clones the
' selected row with an incremented counter.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports stdole
Partial Module ModYrch

    ''' <summary>
    ''' Writes values from row i of MsfgSource into row rw of msfg1; the n-th token of strnewinput
    ''' is the destination for the n-th token of stroldinput. Empty strings write nothing, and an
    ''' error is logged and ends the copy with the remaining pairs unprocessed.
    ''' </summary>
    Private Sub form1_putvaluestocolumns_yrch(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rw As Integer, ByRef strnewinput As String, ByRef stroldinput As String, ByRef i As Integer, ByRef MsfgSource As AxwingridCAERPV1.Axwingrid, Optional ByRef processflag As Boolean = False, Optional ByRef DestGrdAvoid14Subtract As Boolean = False, Optional ByVal WindowNamePY As String = "", Optional ByVal WindownameCY As String = "", Optional ByVal IndexPy As String = "", Optional ByVal IndexCY As String = "")
        On Error GoTo ErrHandler3

        ' Slots 1 to 20 hold the parsed destination tokens; a list with more than 20 tokens raises
        ' an index error and lands in the handler.
        Dim tempinput(20) As String 'changed in 8.0.4.15(from 11)
        Dim start1 As Integer, finish1 As Integer, j As Integer
        Dim unknownflag As Boolean, CheckboxInd As Integer
        Dim csr As Integer
        Dim curlen1 As Integer, curchar1 As Integer
        Dim ind1 As Integer, k As Integer
        Dim colind As Integer, oldrowsel As Integer
        Dim tempstr As String
        Dim tempstr1 As String = ""
        start1 = 1
        finish1 = 1
        curlen1 = Len(strnewinput)
        For j = start1 To curlen1
            ' Each token starts just after a backslash and runs to the next one or to the end. For
            ' "\3\5" the first pass reads "3" from position 2, then j is set so Next lands on
            ' position 3 and the second pass reads "5". Text before the first backslash is
            ' skipped, while a string with no backslash is read whole as one token.
            curchar1 = InStr(j, strnewinput, "\") + 2 - 1
            ind1 = InStr(curchar1, strnewinput, "\")
            If ind1 = 0 Then
                ind1 = curlen1 + 1
            End If
            tempstr1 = Trim(Mid(strnewinput, curchar1, ind1 - curchar1))
            tempinput(finish1) = tempstr1
            If InStr(1, tempinput(finish1), "CHK(", vbTextCompare) = 0 Then
                If DestGrdAvoid14Subtract = False Then
                    ' Numeric destinations above 35 are stored shifted by 14, so "40" becomes 26;
                    ' CHK tokens keep their text, and when DestGrdAvoid14Subtract is True no
                    ' destination is shifted.
                    If Val(tempinput(finish1)) > 35 Then
                        tempinput(finish1) = Val(tempinput(finish1)) - 14
                    End If
                End If
            End If
            If ind1 = 0 Then Exit For
            ' Setting j to one before the closing backslash makes Next land on it, so the
            ' following search starts there; finish1 counts tokens from 1.
            start1 = ind1 - 1
            j = start1
            finish1 = finish1 + 1
        Next j
        ' The source list is walked the same way, and finish1 restarts at 1 so each source token
        ' meets the destination token at the same position.
        start1 = 1
        finish1 = 1
        curlen1 = Len(stroldinput)
        For j = start1 To curlen1
            curchar1 = InStr(j, stroldinput, "\") + 2 - 1
            ind1 = InStr(curchar1, stroldinput, "\")
            If ind1 = 0 Then
                ind1 = curlen1 + 1
            End If
            unknownflag = False
            tempstr = Trim(Mid(stroldinput, curchar1, ind1 - curchar1))
            If InStr(1, tempstr, "CHK(") = 1 Then
                ' A CHK(n) source reads checkbox n through GetOrPutStr in read mode, keyed by
                ' source column 20 with its commas removed; n is the text between "CHK(" and the
                ' last character, so "CHK(3)" gives "3".
                tempstr1 = GetOrPutStr(msfg1, "CHECKBOX," & Mid(tempstr, 5, Len(tempstr) - 5) & "," & Replace(MsfgSource.get_TextMatrix(i, 20), ",", ""), False)
                unknownflag = True
            Else
                csr = CInt(Val(tempstr))
                ' k keeps the unshifted source column for ChkPrevYearInput, while csr is shifted
                ' like the destinations, so source "40" reads grid column 26.
                k = csr
                If csr > 35 Then csr = csr - 14
                ' A non-positive source, including a non-numeric token that Val reads as 0, leaves
                ' unknownflag False, and nothing is written for this pair.
                If (csr > 0 And Val(tempinput(finish1)) > 0) Or (csr > 0 And InStr(1, tempinput(finish1), "CHK(", vbTextCompare)) = 1 Then
                    ' Cases 0 to 5 read columns 1 to 6, which equals csr, so every branch reads
                    ' column csr of source row i.
                    Select Case csr - 1
                        Case 0
                            tempstr1 = MsfgSource.get_TextMatrix(i, 1)
                        Case 1
                            tempstr1 = MsfgSource.get_TextMatrix(i, 2)
                        Case 2
                            tempstr1 = MsfgSource.get_TextMatrix(i, 3)
                        Case 3
                            tempstr1 = MsfgSource.get_TextMatrix(i, 4)
                        Case 4
                            tempstr1 = MsfgSource.get_TextMatrix(i, 5)
                        Case 5
                            tempstr1 = MsfgSource.get_TextMatrix(i, 6)
                        Case Else
                            tempstr1 = MsfgSource.get_TextMatrix(i, csr)
                    End Select
                    unknownflag = True
                End If
            End If
            If unknownflag Then 'Checkbox with value "yes" means unknown
                If InStr(1, tempinput(finish1), "CHK(", vbTextCompare) = 1 Then
                    ' A CHK(n) destination stores the value as checkbox n of row rw through
                    ' GetOrPutStr in write mode instead of writing a cell.
                    CheckboxInd = CShort(Mid(tempinput(finish1), 5, Len(tempinput(finish1)) - 5))
                    GetOrPutStr(msfg1, "CHECKBOX," & CheckboxInd & "," & rw & "," & tempstr1, True)
                Else
                    msfg1.set_TextMatrix(rw, Val(tempinput(finish1)), tempstr1) 'direct putting in msfgi grid
                    ' When the stored destination exceeds 21 and the shift is enabled, colind adds
                    ' 14 back, so "40" (stored as 26) reports 40 to ChkPrevYearInput and
                    ' ImportedCellMakeInputFinal; a destination left at 22 to 35 also gains 14
                    ' here.
                    If Val(tempinput(finish1)) + 14 > 35 And DestGrdAvoid14Subtract = False Then
                        colind = CInt(Val(tempinput(finish1)) + 14)
                    Else
                        colind = CInt(Val(tempinput(finish1)))
                    End If
                    If ChkPrevYearInput(MsfgSource, k, i, WindowNamePY, IndexPy, WindownameCY, IndexCY, colind) = True Then
                        ImportedCellMakeInputFinal(msfg1, colind, rw)
                    End If
                End If
            End If

            If processflag = True Then
                ' Formulas for row rw run with filemodule.rowsel temporarily set to rw and
                ' restored afterwards. They are skipped when csr is 1, and for a checkbox pair csr
                ' keeps the last numeric value it held.
                If csr <> 1 Then
                    oldrowsel = filemodule.rowsel
                    filemodule.rowsel = rw
                    modFunction.processformula(msfg1, rw)
                    filemodule.rowsel = oldrowsel
                End If
            End If

            If ind1 = 0 Then Exit For

            start1 = ind1 - 1
            j = start1
            finish1 = finish1 + 1
        Next j

        Exit Sub
ErrHandler3:
        ' Errors are only logged with the method name, and the sub then returns normally to its
        ' caller.
        modFunction.msglog(Err.Description & Space(10) & "form1_putvaluestocolumns_yrch")
    End Sub

    ''' <summary>
    ''' Uses the same pairing as form1_putvaluestocolumns_yrch, plus an existence check through
    ''' ListItemsExistCheck and optional row addition. Returns True when all pairs were processed,
    ''' and False on an early exit or an error.
    ''' </summary>
    Private Function form1_putvaluestocolumns_yrch_new(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rw As Integer, ByRef strnewinput As String, ByRef stroldinput As String, ByRef i As Integer, ByRef MsfgSource As AxwingridCAERPV1.Axwingrid, ByRef argument As String, Optional ByRef processflag As Boolean = False, Optional ByRef DestGrdAvoid14Subtract As Boolean = False, Optional ByRef WindowNamePY As String = "", Optional ByRef WindownameCY As String = "", Optional ByRef IndexPy As String = "", Optional ByRef IndexCY As String = "", Optional ByRef AddNewRowIfNeeded As Boolean = False) As Boolean
        On Error GoTo ErrHandler3

        Dim tempinput(20) As String 'changed in 8.0.4.15(from 11)
        Dim start1 As Integer, finish1 As Integer, j As Integer
        Dim unknownflag As Boolean, CheckboxInd As Integer
        Dim csr As Integer
        Dim curlen1 As Integer, curchar1 As Integer
        Dim ind1 As Integer, k As Integer
        Dim colind As Integer, oldrowsel As Integer
        Dim tempstr As String
        Dim tempstr1 As String = ""
        Dim FilChk As Boolean
        Dim summingrowvalue As Integer

        ' Column 19 containing an upper-case F makes destination column 3, rather than 1, the
        ' column that drives the existence check and row addition.
        If InStr(1, msfg1.get_TextMatrix(rw, 19), "F", vbBinaryCompare) > 0 Then
            summingrowvalue = 3 'Need to check in other months, only for summary
        Else
            summingrowvalue = 1
        End If
        FilChk = False
        ' Without the marker in argument, the existence check runs once up front with -1 for both
        ' columns; with the marker it is deferred to the pair whose destination is
        ' summingrowvalue. A True result while FilChk stays False ends the function with the
        ' default False before anything is written.
        If InStr(1, argument, "#OTHERCOL_TO_PRIMARYCOL$YES|", vbBinaryCompare) = 0 Then
            If AddNewRowIfNeeded = True Then
                If ListItemsExistCheck(WindownameCY, msfg1, MsfgSource, i, rw, 0, FilChk, False, True, -1, -1, Nothing) Then
                    If FilChk = False Then
                        Exit Function
                    End If
                End If
            End If
        End If

        start1 = 1
        finish1 = 1
        curlen1 = Len(strnewinput)
        For j = start1 To curlen1
            curchar1 = InStr(j, strnewinput, "\") + 2 - 1
            ind1 = InStr(curchar1, strnewinput, "\")
            If ind1 = 0 Then
                ind1 = curlen1 + 1
            End If
            tempstr1 = Trim(Mid(strnewinput, curchar1, ind1 - curchar1))
            tempinput(finish1) = tempstr1
            If InStr(1, tempinput(finish1), "CHK(", vbTextCompare) = 0 Then
                If DestGrdAvoid14Subtract = False Then
                    If Val(tempinput(finish1)) > 35 Then
                        tempinput(finish1) = Val(tempinput(finish1)) - 14
                    End If
                End If
            End If
            If ind1 = 0 Then Exit For
            start1 = ind1 - 1
            j = start1
            finish1 = finish1 + 1
        Next j
        start1 = 1
        finish1 = 1
        curlen1 = Len(stroldinput)
        For j = start1 To curlen1
            curchar1 = InStr(j, stroldinput, "\") + 2 - 1
            ind1 = InStr(curchar1, stroldinput, "\")
            If ind1 = 0 Then
                ind1 = curlen1 + 1
            End If
            unknownflag = False
            tempstr = Trim(Mid(stroldinput, curchar1, ind1 - curchar1))
            If InStr(1, tempstr, "CHK(") = 1 Then
                tempstr1 = GetOrPutStr(msfg1, "CHECKBOX," & Mid(tempstr, 5, Len(tempstr) - 5) & "," & Replace(MsfgSource.get_TextMatrix(i, 20), ",", ""), False)
                unknownflag = True
            Else
                csr = CInt(Val(tempstr))
                k = csr
                If csr > 35 Then csr = csr - 14
                If (csr > 0 And Val(tempinput(finish1)) > 0) Or (csr > 0 And InStr(1, tempinput(finish1), "CHK(", vbTextCompare)) = 1 Then
                    ' Reads column csr directly, giving the same result as the case list in the
                    ' older sub.
                    tempstr1 = MsfgSource.get_TextMatrix(i, csr)
                    unknownflag = True
                    If InStr(1, argument, "#OTHERCOL_TO_PRIMARYCOL$YES|", vbBinaryCompare) > 0 Then
                        If AddNewRowIfNeeded = True Then
                            If FilChk = False Then
                                ' Only the pair whose destination is summingrowvalue triggers the
                                ' deferred check, passing both the shifted and the unshifted
                                ' source column; an exit here leaves the earlier pairs already
                                ' written.
                                If Val(tempinput(finish1)) = summingrowvalue Then
                                    If ListItemsExistCheck(WindownameCY, msfg1, MsfgSource, i, rw, 0, FilChk, False, True, csr, k, Nothing) Then
                                        If FilChk = False Then
                                            Exit Function
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            If unknownflag Then 'Checkbox with value "yes" means unknown
                ' A row is added before the summing pair is written while FilChk is still False;
                ' addrow is used inside a child window and addrow_form1_yrch otherwise.
                If AddNewRowIfNeeded = True And Val(tempinput(finish1)) = summingrowvalue And FilChk = False Then
                    If inchildwindow = True Then
                        addrow(msfg1, 0)
                    Else
                        addrow_form1_yrch(msfg1)
                    End If
                End If

                If InStr(1, tempinput(finish1), "CHK(", vbTextCompare) = 1 Then
                    CheckboxInd = CShort(Mid(tempinput(finish1), 5, Len(tempinput(finish1)) - 5))
                    GetOrPutStr(msfg1, "CHECKBOX," & CheckboxInd & "," & rw & "," & tempstr1, True)
                Else
                    ' Once FilChk is True the summing column is left untouched, while the other
                    ' destination columns are still written.
                    If FilChk = False Or Val(tempinput(finish1)) <> summingrowvalue Then
                        msfg1.set_TextMatrix(rw, Val(tempinput(finish1)), tempstr1) 'direct putting in msfgi grid
                        If Val(tempinput(finish1)) + 14 > 35 And DestGrdAvoid14Subtract = False Then
                            colind = CInt(Val(tempinput(finish1)) + 14)
                        Else
                            colind = CInt(Val(tempinput(finish1)))
                        End If
                        If ChkPrevYearInput(MsfgSource, k, i, WindowNamePY, IndexPy, WindownameCY, IndexCY, colind) = True Then
                            ImportedCellMakeInputFinal(msfg1, colind, rw)
                        End If
                    End If
                End If
            End If

            If processflag = True Then
                If csr <> 1 Then
                    oldrowsel = filemodule.rowsel
                    filemodule.rowsel = rw
                    modFunction.processformula(msfg1, rw)
                    filemodule.rowsel = oldrowsel
                End If
            End If

            If ind1 = 0 Then Exit For

            start1 = ind1 - 1
            j = start1
            finish1 = finish1 + 1
        Next j

        form1_putvaluestocolumns_yrch_new = True
        Exit Function
ErrHandler3:
        ' Errors are logged with the method name and make the function return False.
        modFunction.msglog(Err.Description & Space(10) & "form1_putvaluestocolumns_yrch_new")
        form1_putvaluestocolumns_yrch_new = False
    End Function

    ''' <summary>
    ''' Inserts a copy of the selected row below it, with the column 8 counter advanced, column 9
    ''' reset to "0" and column 15 cut to its second part.
    ''' </summary>
    Private Sub addrow_form1_yrch(ByVal msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler

        Dim nn As Integer
        Dim temp1 As String
        Dim tempnew As String = ""
        Dim i As Integer

        samecolwidth = False
        ' A selected row whose column 11 is "1" gets no new row.
        If Trim(msfg1.get_TextMatrix(rowsel, 11)) = "1" Then
            Exit Sub
        End If
        ' The new row is inserted at rowsel + 1, so every copy below reads from rowsel and writes
        ' to the row directly under it; columns 1 to 7 are not copied.
        msfg1.AddItem(" ", rowsel + 1)
        msfg1.set_TextMatrix(rowsel + 1, 0, msfg1.get_TextMatrix(rowsel, 0))

        For i = 8 To 21
            Select Case True
                Case i = 8
                    ' Without a "*" in column 14 or a "." after it in column 8 there is no
                    ' counter, and column 8 is copied as it is.
                    nn = InStr(1, Trim(msfg1.get_TextMatrix(rowsel, 14)), "*", vbBinaryCompare)
                    If nn = 0 OrElse InStr(nn, Trim(msfg1.get_TextMatrix(rowsel, 8)), ".", vbBinaryCompare) = 0 Then
                        msfg1.set_TextMatrix(rowsel + 1, 8, msfg1.get_TextMatrix(rowsel, 8))
                        Exit Select
                    End If
                    ' The counter is the number in column 8 from position nn up to the next ".";
                    ' with column 14 "xx*" and column 8 "A-07.x", nn is 3, "07" gives 7, and temp1
                    ' becomes "8".
                    temp1 = Val(Mid(Trim(msfg1.get_TextMatrix(rowsel, 8)), nn, InStr(nn, Trim(msfg1.get_TextMatrix(rowsel, 8)), ".", vbBinaryCompare) - nn)) + 1

                    ' Str puts a leading space before a positive number, so a length of 2 or less
                    ' means a single digit and "8" is padded to "08"; "10" stays as it is.
                    If Len(Str(CDbl(temp1))) <= 2 Then
                        temp1 = "0" & temp1
                    End If
                    tempnew = temp1

                    ' The last Mid starts at the "." itself, so "A-" & "08" & ".x" gives "A-08.x".
                    temp1 = Mid(Trim(msfg1.get_TextMatrix(rowsel, 8)), 1, nn - 1) & temp1 & Mid(Trim(msfg1.get_TextMatrix(rowsel, 8)), nn + InStr(nn, Trim(msfg1.get_TextMatrix(rowsel, 8)), ".", vbBinaryCompare) - nn)
                    msfg1.set_TextMatrix(rowsel + 1, 8, temp1)
                Case i = 15
                    Dim tempstr() As String
                    'changed in 8.0.0.4
                    Dim tempvar(,) As String
                    ' Column 15 is split with the Sepcut separators, reading the text from
                    ' filemodule.rowsel's row. When there is more than one piece the new row gets
                    ' the second piece; otherwise it gets a plain copy.
                    tempvar = form_SepCutArgArr("Sepcut", "/", "[", "]")
                    tempstr = str_cut(tempvar, msfg1.get_TextMatrix(filemodule.rowsel, 15))

                    If UBound(tempstr) > 0 Then
                        msfg1.set_TextMatrix(rowsel + 1, 15, tempstr(1))
                    Else
                        msfg1.set_TextMatrix(rowsel + 1, 15, msfg1.get_TextMatrix(rowsel, 15))
                    End If
                    tempvar = Nothing
                    tempstr = Nothing
                Case i = 9
                    msfg1.set_TextMatrix(rowsel + 1, 9, "0")
                Case Else
                    msfg1.set_TextMatrix(rowsel + 1, i, msfg1.get_TextMatrix(rowsel, i))
            End Select
        Next
        ' This uses nn and tempnew from the column 8 pass, which always runs first in the loop.
        ' Without a counter, column 13 keeps the copy made in the loop.
        If tempnew <> "" Then msfg1.set_TextMatrix(rowsel + 1, 13, setdatafornextFlexRow(Trim(msfg1.get_TextMatrix(rowsel, 13)), nn, tempnew, 0))
        Exit Sub
ErrHandler:
        ' Errors are only logged, and a row that was already inserted stays in the grid.
        modFunction.msglog(Err.Description & " addrow_form1_yrch ")
    End Sub

End Module
