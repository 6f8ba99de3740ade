' Rebuilds column 6 of a grid and offers two helpers: one finds a labelled row's value, the other
' edits keyed entries inside a delimited string. Unless OnlyCommaReplace is set,
' RestructureValueCol_GST first writes an expanded value for each row into the grid's last column.
' The Rtype argument in column 4 decides how caret, pipe and backtick separators are rewritten,
' and rows with a Count argument repeat their own pieces to match the shape of another row's
' value, found through get_LR_label_value. A second pass copies the result back into column 6,
' formatting numeric pieces with currformat for rows marked C, and then drops the last column, so
' that column must hold nothing the caller needs.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction4

	''' <summary>
	''' With OnlyCommaReplace True both the expansion pass and the removal of the last column are
	''' skipped, and column 6 is only reformatted in place.
	''' </summary>
	Public Sub RestructureValueCol_GST(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal OnlyCommaReplace As Boolean = False)
        On Error GoTo ErrHandler
        Dim AddCarect As Boolean
        Dim rowTyp As String
        Dim CountCarect As String
        Dim ThisValCarect, RepeatPipeCarect As String
        ' Filled ByRef by get_LR_label_value with the Count row's Rtype; it is only assigned when
        ' that row is found, so a failed lookup keeps the value left by an earlier row.
        Dim CountLblRtypeCarect As String = ""
        Dim CarectarArr() As String
        Dim CarectArrCnt As Integer
        Dim LrOkValue As Boolean
        Dim NstCarectarArr() As String
        Dim NstCarectArrCnt As Integer
        Dim PipeCarectStr As String
        Dim PipeCarectArr() As String
        Dim PipeCarectArrCnt As Integer
        Dim NstPipeCarectArr() As String
        Dim NstPipeCarectArrCnt As Integer
        Dim PipeCarectarStr As String
        Dim CarectStrVal As String
        Dim RtypeStr As String
        Dim strVal As String = ""
        Dim tmpidx1, tmpidx3, tmpColCnt, colIdx As Integer
        Dim tmpCol1() As String
        Dim RowIdx, Rowi, RowCol As Integer

        If OnlyCommaReplace = False Then
            Do While RowIdx <= msfg.Rows - 1
                rowTyp = msfg.get_TextMatrix(RowIdx, 4)
                RtypeStr = getArgColVal("Rtype", rowTyp)
                ' RRR rows lose their carets and pipes and backticks become carets, so "a`b`|c`"
                ' becomes "a^b^c^".
                If UCase(Trim(RtypeStr)) = "RRR" Then
                    PipeCarectarStr = msfg.get_TextMatrix(RowIdx, 6)
                    PipeCarectarStr = Replace(PipeCarectarStr, "^", "")
                    PipeCarectarStr = Replace(PipeCarectarStr, "|", "")
                    PipeCarectarStr = Replace(PipeCarectarStr, "`", "^")
                    msfg.set_TextMatrix(RowIdx, msfg.Cols - 1, PipeCarectarStr)
                ElseIf UCase(Trim(RtypeStr)) = "RR" Then
                    PipeCarectarStr = msfg.get_TextMatrix(RowIdx, 6)
                    PipeCarectarStr = Replace(PipeCarectarStr, "^", "")
                    PipeCarectArr = Split(PipeCarectarStr, "|")

                    If PipeCarectarStr = "" Then
                        PipeCarectArrCnt = -1
                    Else
                        PipeCarectArrCnt = UBound(PipeCarectArr)
                    End If

                    RepeatPipeCarect = UCase(Trim(getArgColVal("RepeatPipe", rowTyp)))
                    CountCarect = getArgColVal("Count", rowTyp)

                    ' Without a Count argument each pipe piece maps to one caret piece, so
                    ' "10|20|" becomes "10^20^".
                    If Trim(CountCarect) = "" Then
                        PipeCarectarStr = Replace(PipeCarectarStr, "|", "^")
                        msfg.set_TextMatrix(RowIdx, msfg.Cols - 1, PipeCarectarStr)
                    Else
                        ' The Count row's value fixes how many times each of this row's pipe
                        ' pieces is written, and its Rtype picks how deeply that value is split.
                        CarectStrVal = get_LR_label_value(msfg, CountCarect, CountLblRtypeCarect)
                        CarectStrVal = Replace(CarectStrVal, "^", "")
                        CarectarArr = Split(CarectStrVal, "|")
                        ' Split on an empty string still returns one empty element, so the count
                        ' is forced to -1 and the following loops run zero times.
                        If CarectStrVal = "" Then
                            CarectArrCnt = -1
                        Else
                            CarectArrCnt = UBound(CarectarArr)
                        End If
                        CarectStrVal = ""

                        ' Only an RRR Count row is handled here; for any other Count Rtype nothing
                        ' is written and this row's last column keeps its earlier content.
                        If UCase(Trim(CountLblRtypeCarect)) = "RRR" Then
                            ' ALL repeats the piece for every backtick entry: own "10|20|" with
                            ' Count "a`b`|c`|" gives "10^10^20^".
                            If RepeatPipeCarect = "ALL" Then
                                ' PipeCarectArr is indexed by the Count value's segment number, so
                                ' this row needs at least as many pipe pieces as the Count value
                                ' has; otherwise the out-of-range index jumps to ErrHandler.
                                For Rowi = LBound(CarectarArr) To CarectArrCnt
                                    ThisValCarect = PipeCarectArr(Rowi)
                                    NstCarectarArr = Split(CarectarArr(Rowi), "`")
                                    If CarectarArr(Rowi) = "" Then
                                        NstCarectArrCnt = -1
                                    Else
                                        NstCarectArrCnt = UBound(NstCarectarArr)
                                    End If
                                    ' Runs once per backtick, because the split gives one more
                                    ' element than there are backticks; text after the last
                                    ' backtick is not counted.
                                    For RowCol = LBound(NstCarectarArr) To NstCarectArrCnt - 1
                                        CarectStrVal = CarectStrVal & ThisValCarect & "^"
                                    Next RowCol
                                Next Rowi
                                msfg.set_TextMatrix(RowIdx, msfg.Cols - 1, CarectStrVal)
                            Else
                                ' Otherwise the piece appears once per pipe segment, followed by
                                ' empty slots: the same example gives "10^^20^".
                                For Rowi = LBound(CarectarArr) To CarectArrCnt
                                    ThisValCarect = PipeCarectArr(Rowi)
                                    LrOkValue = True
                                    NstCarectarArr = Split(CarectarArr(Rowi), "`")
                                    If CarectarArr(Rowi) = "" Then
                                        NstCarectArrCnt = -1
                                    Else
                                        NstCarectArrCnt = UBound(NstCarectarArr)
                                    End If
                                    For RowCol = LBound(NstCarectarArr) To NstCarectArrCnt - 1
                                        If LrOkValue Then
                                            CarectStrVal = CarectStrVal & ThisValCarect & "^"
                                            LrOkValue = False
                                        Else
                                            CarectStrVal = CarectStrVal & "^"
                                        End If
                                    Next RowCol
                                Next Rowi
                                msfg.set_TextMatrix(RowIdx, msfg.Cols - 1, CarectStrVal)
                            End If
                        End If
                    End If
                ElseIf UCase(Trim(RtypeStr)) = "R" Then
                    ' R rows split both their own value and the Count value on carets, and each
                    ' caret segment of the Count value may nest pipes and backticks.
                    PipeCarectStr = msfg.get_TextMatrix(RowIdx, 6)
                    PipeCarectArr = Split(PipeCarectStr, "^")

                    If PipeCarectStr = "" Then
                        PipeCarectArrCnt = -1
                    Else
                        PipeCarectArrCnt = UBound(PipeCarectArr)
                    End If
                    RepeatPipeCarect = UCase(Trim(getArgColVal("RepeatPipe", rowTyp)))
                    CountCarect = getArgColVal("Count", rowTyp)

                    CarectStrVal = get_LR_label_value(msfg, CountCarect, CountLblRtypeCarect)
                    CarectarArr = Split(CarectStrVal, "^")
                    If CarectStrVal = "" Then
                        CarectArrCnt = -1
                    Else
                        CarectArrCnt = UBound(CarectarArr)
                    End If

                    CarectStrVal = ""

                    If UCase(Trim(CountLblRtypeCarect)) = "RRR" Then
                        ' ALL writes one copy per backtick entry in every pipe sub-segment of the
                        ' matching caret segment.
                        If RepeatPipeCarect = "ALL" Then
                            For Rowi = LBound(CarectarArr) To CarectArrCnt
                                ThisValCarect = PipeCarectArr(Rowi)
                                NstPipeCarectArr = Split(CarectarArr(Rowi), "|")
                                If CarectarArr(Rowi) = "" Then
                                    NstPipeCarectArrCnt = -1
                                Else
                                    NstPipeCarectArrCnt = UBound(NstPipeCarectArr)
                                End If

                                For RowCol = LBound(NstPipeCarectArr) To NstPipeCarectArrCnt - 1
                                    NstCarectarArr = Split(NstPipeCarectArr(RowCol), "`")
                                    If NstPipeCarectArr(RowCol) = "" Then
                                        NstCarectArrCnt = -1
                                    Else
                                        NstCarectArrCnt = UBound(NstCarectarArr)
                                    End If
                                    For tmpidx1 = LBound(NstCarectarArr) To NstCarectArrCnt - 1
                                        CarectStrVal = CarectStrVal & ThisValCarect & "^"
                                    Next
                                Next RowCol
                            Next Rowi
                            msfg.set_TextMatrix(RowIdx, msfg.Cols - 1, CarectStrVal)
                        ElseIf RepeatPipeCarect = "YES" Then
                            For Rowi = LBound(CarectarArr) To CarectArrCnt
                                ThisValCarect = PipeCarectArr(Rowi)
                                NstPipeCarectArr = Split(CarectarArr(Rowi), "|")

                                If CarectarArr(Rowi) = "" Then
                                    NstPipeCarectArrCnt = -1
                                Else
                                    NstPipeCarectArrCnt = UBound(NstPipeCarectArr)
                                End If

                                For RowCol = LBound(NstPipeCarectArr) To NstPipeCarectArrCnt - 1
                                    LrOkValue = True
                                    NstCarectarArr = Split(NstPipeCarectArr(RowCol), "`")

                                    If NstPipeCarectArr(RowCol) = "" Then
                                        NstCarectArrCnt = -1
                                    Else
                                        NstCarectArrCnt = UBound(NstCarectarArr)
                                    End If

                                    For tmpidx1 = LBound(NstCarectarArr) To NstCarectArrCnt - 1
                                        If LrOkValue Then
                                            CarectStrVal = CarectStrVal & ThisValCarect & "^"
                                            LrOkValue = False
                                        Else
                                            CarectStrVal = CarectStrVal & "^"
                                        End If
                                    Next
                                Next RowCol
                            Next Rowi
                            msfg.set_TextMatrix(RowIdx, msfg.Cols - 1, CarectStrVal)
                        Else
                            ' Any other RepeatPipe value writes the piece once per caret segment,
                            ' with LrOkValue reset only here, and leaves every later entry empty.
                            For Rowi = LBound(CarectarArr) To CarectArrCnt
                                ThisValCarect = PipeCarectArr(Rowi)
                                LrOkValue = True
                                NstPipeCarectArr = Split(CarectarArr(Rowi), "|")

                                If CarectarArr(Rowi) = "" Then
                                    NstPipeCarectArrCnt = -1
                                Else
                                    NstPipeCarectArrCnt = UBound(NstPipeCarectArr)
                                End If

                                For RowCol = LBound(NstPipeCarectArr) To NstPipeCarectArrCnt - 1
                                    NstCarectarArr = Split(NstPipeCarectArr(RowCol), "`")

                                    If NstPipeCarectArr(RowCol) = "" Then
                                        NstCarectArrCnt = -1
                                    Else
                                        NstCarectArrCnt = UBound(NstCarectarArr)
                                    End If

                                    For tmpidx1 = LBound(NstCarectarArr) To NstCarectArrCnt - 1
                                        If LrOkValue Then
                                            CarectStrVal = CarectStrVal & ThisValCarect & "^"
                                            LrOkValue = False
                                        Else
                                            CarectStrVal = CarectStrVal & "^"
                                        End If
                                    Next
                                Next RowCol
                            Next Rowi
                            msfg.set_TextMatrix(RowIdx, msfg.Cols - 1, CarectStrVal)
                        End If
                    ElseIf UCase(Trim(CountLblRtypeCarect)) = "RR" Then
                        If RepeatPipeCarect = "ALL" Then
                            For Rowi = LBound(CarectarArr) To CarectArrCnt
                                ThisValCarect = PipeCarectArr(Rowi)
                                NstPipeCarectArr = Split(CarectarArr(Rowi), "|")

                                If CarectarArr(Rowi) = "" Then
                                    NstPipeCarectArrCnt = -1
                                Else
                                    NstPipeCarectArrCnt = UBound(NstPipeCarectArr)
                                End If

                                For RowCol = LBound(NstPipeCarectArr) To NstPipeCarectArrCnt - 1
                                    CarectStrVal = CarectStrVal & ThisValCarect & "^"
                                Next
                            Next Rowi
                            msfg.set_TextMatrix(RowIdx, msfg.Cols - 1, CarectStrVal)
                        Else
                            For Rowi = LBound(CarectarArr) To CarectArrCnt
                                ThisValCarect = PipeCarectArr(Rowi)
                                LrOkValue = True
                                NstPipeCarectArr = Split(CarectarArr(Rowi), "|")

                                If CarectarArr(Rowi) = "" Then
                                    NstPipeCarectArrCnt = -1
                                Else
                                    NstPipeCarectArrCnt = UBound(NstPipeCarectArr)
                                End If

                                For RowCol = LBound(NstPipeCarectArr) To NstPipeCarectArrCnt - 1
                                    If LrOkValue Then
                                        CarectStrVal = CarectStrVal & ThisValCarect & "^"
                                        LrOkValue = False
                                    Else
                                        CarectStrVal = CarectStrVal & "^"
                                    End If
                                Next RowCol
                            Next Rowi
                            msfg.set_TextMatrix(RowIdx, msfg.Cols - 1, CarectStrVal)
                        End If
                    End If
                Else
                    ' Rows of any other Rtype are copied unchanged, so the second pass reads a
                    ' value for every row.
                    msfg.set_TextMatrix(RowIdx, msfg.Cols - 1, msfg.get_TextMatrix(RowIdx, 6))
                End If
                ' The builders append to CarectStrVal, so it is cleared before the next row.
                CarectStrVal = ""
                RowIdx = RowIdx + 1
            Loop
        End If

        ' Reads the expanded last column after the first pass, or column 6 itself when only
        ' reformatting.
        If OnlyCommaReplace = True Then
            colIdx = 6
        Else
            colIdx = msfg.Cols - 1
        End If
        RowIdx = 0
        Do While RowIdx <= msfg.Rows - 1
            AddCarect = False
            ' A row is formatted when its C argument is YES and its column 1 label contains R, or
            ' when column 4 is exactly C.
            If UCase(Trim(getArgColVal("C", msfg.get_TextMatrix(RowIdx, 4)))) = "YES" And InStr(1, UCase(msfg.get_TextMatrix(RowIdx, 1)), "R") > 0 Then
                AddCarect = True
            ElseIf UCase(Trim(msfg.get_TextMatrix(RowIdx, 4))) = "C" Then
                AddCarect = True
            End If
            If AddCarect Then
                ' Multi-piece values are formatted piece by piece; a value without carets is
                ' formatted as a whole.
                If InStr(1, msfg.get_TextMatrix(RowIdx, colIdx), "^") > 0 Then
                    tmpCol1 = Split(msfg.get_TextMatrix(RowIdx, colIdx), "^")

                    If msfg.get_TextMatrix(RowIdx, colIdx) = "" Then
                        tmpColCnt = -1
                    Else
                        tmpColCnt = UBound(tmpCol1)
                    End If

                    ' Only caret-terminated pieces are kept, so text after the last caret is
                    ' dropped: "1^2" keeps just the formatted "1" followed by a caret.
                    For tmpidx3 = LBound(tmpCol1) To tmpColCnt - 1
                        ThisValCarect = tmpCol1(tmpidx3)
                        If IsNumeric(ThisValCarect) Then ThisValCarect = currformat(ThisValCarect, True, "KS", False, False)
                        strVal = strVal & ThisValCarect & "^"
                    Next tmpidx3
                    msfg.set_TextMatrix(RowIdx, 6, strVal)
                    ' strVal is shared across rows and must be emptied after each write.
                    strVal = ""
                Else
                    If IsNumeric(msfg.get_TextMatrix(RowIdx, colIdx)) Then
                        msfg.set_TextMatrix(RowIdx, 6, currformat(msfg.get_TextMatrix(RowIdx, colIdx), True, "KS", False, False))
                    Else
                        msfg.set_TextMatrix(RowIdx, 6, msfg.get_TextMatrix(RowIdx, colIdx))
                    End If
                End If
            Else
                ' In OnlyCommaReplace mode colIdx is 6, so this writes the value back onto itself.
                msfg.set_TextMatrix(RowIdx, 6, msfg.get_TextMatrix(RowIdx, colIdx))
            End If
            RowIdx = RowIdx + 1
        Loop
        If OnlyCommaReplace = False Then
            ' Removes the scratch column the first pass filled; an error jumps past this, leaving
            ' the extra column in place.
            msfg.Cols = msfg.Cols - 1
        End If
        Erase CarectarArr
        Erase NstPipeCarectArr
        Erase PipeCarectArr
        Erase NstCarectarArr
        Exit Sub

' Logs the error and returns; rows already processed keep their rewritten values.
ErrHandler:
        msglog(Err.Description & Space(10) & "RestructureValueCol_GST" & Space(10), False, True)
	End Sub

	''' <summary>
	''' Returns column 6 of the row whose label is lblValue and sets CountLblRtype to that row's
	''' Rtype; if no row matches it returns "" and leaves CountLblRtype unchanged.
	''' </summary>
	Public Function get_LR_label_value(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal lblValue As String, ByRef CountLblRtype As String) As String
		Dim ArgRow As Integer
		get_LR_label_value = ""
		On Error GoTo ErrHandler
		' Tries readmsfgformsDictnry first; when it returns True, ArgRow is used as the row index
		' with no further label check.
		If readmsfgformsDictnry(lblValue, ArgRow, "get_LR_label_value") Then
            CountLblRtype = getArgColVal("Rtype", msfg.get_TextMatrix(ArgRow, 4))
            get_LR_label_value = msfg.get_TextMatrix(ArgRow, 6)
        Else
            Dim RowIdx As Integer
            ' Otherwise column 1 is scanned for an exact, case-sensitive match, and the first
            ' matching row wins.
            For RowIdx = 0 To msfg.Rows - 1
                If msfg.get_TextMatrix(RowIdx, 1) = lblValue Then
                    CountLblRtype = getArgColVal("Rtype", msfg.get_TextMatrix(RowIdx, 4))
                    get_LR_label_value = msfg.get_TextMatrix(RowIdx, 6)
                    Exit Function
                End If
            Next RowIdx
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "get_LR_label_value" & Space(10), False, True)
    End Function

    ''' <summary>
    ''' Entries sit in SpaceColVal as "$%key$%value$%key$%". setpart 0 sets the whole value, 1 the
    ''' part before "/", and 2 the part after it.
    ''' </summary>
    Function SetSpaceColSpecialStringValues(ByVal SpaceColVal As String, ByVal key As String, ByVal keyValue As String, Optional ByVal setpart As Byte = 0) As String
        SetSpaceColSpecialStringValues = ""
        On Error GoTo ErrHandler
        Dim val, getFstVal As String
        ' The current value is needed so that the exact old block can be found and replaced below.
        getFstVal = getSpaceColSpecialStringValues(SpaceColVal, key, 3)
        ' Keys in this list always get their whole value set and setpart is ignored; the key
        ' lookup here ignores case.
        If InStr(1, "|JSONGRPID|DATFILE|GETUNQKEY|JSONREQID|JSONSPL|JSONIMPDT|PARENTGRPID|TOKENUNQ|WEB_REQ_DT|WEB_REQ_DT_ORG|SHOWINPAPERRETURN|FLTOKEN|GSP_PEND|WEB_REQ_XL_DT|", "|" & key & "|", CompareMethod.Text) > 0 Then
            ' A missing key is appended as a new block at the end.
            If InStr(1, SpaceColVal, "$%" & key & "$%", CompareMethod.Text) = 0 Then Return SpaceColVal & "$%" & key & "$%" & keyValue & "$%" & key & "$%"
            ' Replace compares case-sensitively and swaps every identical block, so the key's case
            ' and getFstVal must match the stored text exactly for anything to change.
            Return Replace(SpaceColVal, "$%" & key & "$%" & getFstVal & "$%" & key & "$%", "$%" & key & "$%" & keyValue & "$%" & key & "$%")
        End If
        If InStr(1, SpaceColVal, "$%" & key & "$%", CompareMethod.Text) = 0 Then
            If setpart = 0 Then
                Return SpaceColVal & "$%" & key & "$%" & keyValue & "$%" & key & "$%"
            ElseIf setpart = 1 Then
                ' Appending with setpart 1 gives "$%key$%x/$%key$%", leaving the right part empty.
                Return SpaceColVal & "$%" & key & "$%" & keyValue & "/$%" & key & "$%"
            ElseIf setpart = 2 Then
                Return SpaceColVal & "$%" & key & "$%/" & keyValue & "$%" & key & "$%"
            End If
        Else
            If setpart = 0 Then
                Return Replace(SpaceColVal, "$%" & key & "$%" & getFstVal & "$%" & key & "$%", "$%" & key & "$%" & keyValue & "$%" & key & "$%")
            ElseIf setpart = 1 Then
                ' setpart 1 keeps the old right part: old "a/b" with new "x" gives "x/b", while an
                ' old value with no slash gives "x/".
                If getFstVal = "" Or InStr(1, getFstVal, "/") = 0 Then
                    keyValue = keyValue & "/"
                Else
                    val = Mid(getFstVal, InStr(1, getFstVal, "/") + 1)
                    keyValue = keyValue & "/" & val
                End If
                Return Replace(SpaceColVal, "$%" & key & "$%" & getFstVal & "$%" & key & "$%", "$%" & key & "$%" & keyValue & "$%" & key & "$%")
            ElseIf setpart = 2 Then
                ' setpart 2 keeps the old left part: old "a/b" with new "y" gives "a/y", while an
                ' old value with no slash gives "/y".
                If getFstVal = "" Or InStr(1, getFstVal, "/") = 0 Then
                    keyValue = "/" & keyValue
                Else
                    val = Mid(getFstVal, 1, InStr(1, getFstVal, "/") - 1)
                    keyValue = val & "/" & keyValue
                End If
                Return Replace(SpaceColVal, "$%" & key & "$%" & getFstVal & "$%" & key & "$%", "$%" & key & "$%" & keyValue & "$%" & key & "$%")
            End If
        End If
        ' Reached only when setpart is outside 0 to 2, so the function returns "" rather than the
        ' input string.
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "SetSpaceColSpecialStringValues", False, True)
    End Function
End Module
