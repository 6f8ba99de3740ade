' Decides whether one row of a source grid passes a set of filter conditions held in a second
' grid, and hides or moves the row when it fails. ChkCondition_GST writes each condition's TrueVal
' or FalseVal result into column 6 of the condition grid, joins those results with the column 0
' text into one bracketed string, and hands it to EvalauteCondn. EvalauteCondn reduces that string
' one innermost parenthesised group at a time, calling evaluate to collapse each group's AND/OR
' text into a single result. A failing row is either given zero height or copied to a temporary
' grid by MoveCondnNotMatchingRowsToTempGrd and taken out of the source.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Module ModFilter
	
	
    ''' <summary>
    ''' Returns 1 when the row matches or when the condition grid has no comparison rows, and 0
    ''' otherwise, including unbalanced brackets, errors and an early stop for only_conditn_check.
    ''' Condition rows start at row 1: column 2 holds the operator, column 3 the value to compare
    ''' against, column 4 the source column index and column 5 a one-letter type code.
    ''' </summary>
    Function ChkCondition_GST(ByRef MsfgSource As AxwingridCAERPV1.Axwingrid, ByRef msfgcondn As AxwingridCAERPV1.Axwingrid, ByRef SourceRow As Integer, Optional ByRef StartRow As Integer = 0, Optional ByRef EndRow As Integer = 0, Optional ByRef HideSrcRows As Byte = 0, Optional ByRef msfgtemp As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByVal only_conditn_check As Boolean = False) As Byte
        On Error GoTo errHand
        Dim strCompare As String
        Dim srcStr As String
        Dim condnstr As String
        Dim condnstatus As String
        Dim bnewcondn As Boolean
        Dim parCnt As Integer
        Dim parOpenCnt As Integer
        Dim parclosecnt As Integer
        Dim diffPar As Integer
        Dim Rw As Integer
        Dim msgstring As String = ""
        Dim srow As Integer = 1
        Dim strngCondn As String
        Dim condncol As Integer

        For Rw = srow To msfgcondn.Rows - 1
            condnstatus = FalseVal
            strCompare = Trim(UCase(msfgcondn.TextMatrix(Rw, 2)))
            ' Sort, reverse sort and message rows carry no test, so they get no result here, but
            ' their column 0 text still joins the expression built below.
            If strCompare <> "" And strCompare <> "SORT" And strCompare <> "REVERSE SORT" And strCompare <> "MSG" Then
                bnewcondn = True
                condncol = Val(msfgcondn.TextMatrix(Rw, 4))
                srcStr = MsfgSource.TextMatrix(SourceRow, condncol)
                condnstr = msfgcondn.TextMatrix(Rw, 5)
                strngCondn = msfgcondn.TextMatrix(Rw, 3)
                ' Commas are stripped only for numeric type codes so that Val reads formatted
                ' numbers in full: "1,250" gives 1250 instead of 1. With GST_Software = 1 this
                ' covers N, M, K, J, Z and B; otherwise only N and B, so M, K, J and Z values
                ' compare on the digits before the first comma.
                If filemodule.GST_Software = 1 Then
                    If condnstr = "N" Or condnstr = "M" Or condnstr = "K" Or condnstr = "J" Or condnstr = "Z" Or condnstr = "B" Then
                        srcStr = Replace(srcStr, ",", "")
                        strngCondn = Replace(strngCondn, ",", "")
                    End If
                Else
                    If condnstr = "N" Or condnstr = "B" Then
                        srcStr = Replace(srcStr, ",", "")
                        strngCondn = Replace(strngCondn, ",", "")
                    End If
                End If


                Select Case strCompare
                    Case "EQUALS"
                        ' The type code picks the comparison: the A/E/F/H/P/T/Y group compares
                        ' trimmed text case-insensitively, the N/M/K/J/Z/I/G/B group compares Val
                        ' numbers, D compares dates, and any other code compares numbers only when
                        ' the condition value is numeric.
                        Select Case condnstr
                            'non amount,date
                            Case "A", "E", "F", "H", "P", "T", "Y"
                                If UCase(Trim(srcStr)) = UCase(Trim(strngCondn)) Then
                                    condnstatus = TrueVal
                                End If
                            Case "N", "M", "K", "J", "Z", "I", "G", "B"
                                If Val(srcStr) = Val(strngCondn) Then
                                    condnstatus = TrueVal
                                End If
                            Case "D"
                                ' Two blank dates count as equal; if datevalidity leaves only one
                                ' side blank, the result stays FalseVal instead of reaching CDate.
                                If Trim(srcStr) = "" And Trim(strngCondn) = "" Then
                                    condnstatus = TrueVal
                                Else
                                    srcStr = datevalidity(Trim(srcStr), 0, 0)
                                    strngCondn = datevalidity(Trim(strngCondn), 0, 0)
                                    If Trim(srcStr) <> "" And Trim(strngCondn) <> "" Then
                                        If CDate(srcStr) = CDate(strngCondn) Then
                                            condnstatus = TrueVal
                                        End If
                                    End If
                                End If
                            Case Else
                                If IsNumeric(strngCondn) Then
                                    If Val(srcStr) = Val(strngCondn) Then
                                        condnstatus = TrueVal
                                    End If
                                Else
                                    If UCase(Trim(srcStr)) = UCase(Trim(strngCondn)) Then
                                        condnstatus = TrueVal
                                    End If
                                End If
                        End Select
                    Case "DOES NOT EQUAL"
                        Select Case condnstr
                            'non amount,date
                            Case "A", "E", "F", "H", "P", "T", "Y"
                                If UCase(Trim(srcStr)) <> UCase(Trim(strngCondn)) Then
                                    condnstatus = TrueVal
                                End If
                            Case "N", "M", "K", "J", "Z", "I", "G", "B"
                                If Val(srcStr) <> Val(strngCondn) Then
                                    condnstatus = TrueVal
                                End If
                            Case "D"
                                ' The reverse of EQUALS: both blank is not unequal, but a blank on
                                ' just one side after datevalidity counts as unequal.
                                If Trim(srcStr) = "" And Trim(strngCondn) = "" Then
                                    condnstatus = FalseVal
                                Else
                                    srcStr = datevalidity(Trim(srcStr), 0, 0)
                                    strngCondn = datevalidity(Trim(strngCondn), 0, 0)
                                    If Trim(srcStr) <> "" And Trim(strngCondn) <> "" Then
                                        If CDate(srcStr) <> CDate(strngCondn) Then
                                            condnstatus = TrueVal
                                        End If
                                    Else
                                        condnstatus = TrueVal
                                    End If
                                End If
                            Case Else
                                If IsNumeric(strngCondn) Then
                                    If Val(srcStr) <> Val(strngCondn) Then
                                        condnstatus = TrueVal
                                    End If
                                Else
                                    If UCase(Trim(srcStr)) <> UCase(Trim(strngCondn)) Then
                                        condnstatus = TrueVal
                                    End If
                                End If
                        End Select
                    Case "CONTAINS"
                        ' Case-insensitive substring test on the untrimmed source text.
                        If InStr(1, srcStr, strngCondn, CompareMethod.Text) > 0 Then
                            condnstatus = TrueVal
                        End If
                    Case "DOES NOT CONTAIN"
                        If InStr(1, srcStr, strngCondn, CompareMethod.Text) = 0 Then
                            condnstatus = TrueVal
                        End If
                    Case "BEGINS WITH"
                        ' The match must start at position 1 of the trimmed source; for example,
                        ' source " abc" with condition "AB" gives position 1, so TrueVal.
                        If InStr(1, Trim(srcStr), Trim(strngCondn), CompareMethod.Text) = 1 Then
                            condnstatus = TrueVal
                        End If
                    Case "DOES NOT BEGIN WITH"
                        ' Takes as many leading characters of the upper-cased source as the
                        ' trimmed condition has and compares them with the upper-cased condition.
                        If Mid(UCase(Trim(srcStr)), 1, Len(Trim(strngCondn))) <> UCase(Trim(strngCondn)) Then
                            condnstatus = TrueVal
                        End If
                    Case "LESS THAN OR EQUAL TO"
                        ' Ordered comparisons treat every non-D type as a number, so text that Val
                        ' cannot read counts as 0.
                        Select Case condnstr
                            Case "D"
                                srcStr = datevalidity(Trim(srcStr), 0, 0)
                                strngCondn = datevalidity(Trim(strngCondn), 0, 0)
                                ' A date that datevalidity leaves blank makes the test false
                                ' rather than raising in CDate.
                                If Trim(srcStr) <> "" And Trim(strngCondn) <> "" Then
                                    If CDate(srcStr) <= CDate(strngCondn) Then
                                        condnstatus = TrueVal
                                    End If
                                End If
                            Case Else
                                If Val(srcStr) <= Val(strngCondn) Then
                                    condnstatus = TrueVal
                                End If
                        End Select
                    Case "GREATER THAN OR EQUAL TO"
                        Select Case condnstr
                            Case "D"
                                srcStr = datevalidity(Trim(srcStr), 0, 0)
                                strngCondn = datevalidity(Trim(strngCondn), 0, 0)

                                If Trim(srcStr) <> "" And Trim(strngCondn) <> "" Then
                                    If CDate(srcStr) >= CDate(strngCondn) Then
                                        condnstatus = TrueVal
                                    End If
                                End If
                            Case Else
                                If Val(srcStr) >= Val(strngCondn) Then
                                    condnstatus = TrueVal
                                End If
                        End Select
                    Case "LESS THAN"
                        Select Case condnstr
                            Case "D"
                                srcStr = datevalidity(Trim(srcStr), 0, 0)
                                strngCondn = datevalidity(Trim(strngCondn), 0, 0)
                                If Trim(srcStr) <> "" And Trim(strngCondn) <> "" Then
                                    If CDate(srcStr) < CDate(strngCondn) Then
                                        condnstatus = TrueVal
                                    End If
                                End If
                            Case Else
                                If Val(srcStr) < Val(strngCondn) Then
                                    condnstatus = TrueVal
                                End If
                        End Select
                    Case "GREATER THAN"
                        Select Case condnstr
                            Case "D"
                                srcStr = datevalidity(Trim(srcStr), 0, 0)
                                strngCondn = datevalidity(Trim(strngCondn), 0, 0)
                                If Trim(srcStr) <> "" And Trim(strngCondn) <> "" Then
                                    If CDate(srcStr) > CDate(strngCondn) Then
                                        condnstatus = TrueVal
                                    End If
                                End If
                            Case Else
                                If Val(srcStr) > Val(strngCondn) Then
                                    condnstatus = TrueVal
                                End If
                        End Select
                    Case "ENDS WITH"
                        ' The length check keeps the Mid start at 1 or later. For source "ABC123"
                        ' and condition "123", the start is 6 - (3 - 1) = 4, giving "123", so
                        ' TrueVal.
                        If Len(Trim(srcStr)) >= Len(Trim(strngCondn)) Then
                            If Mid(UCase(Trim(srcStr)), Len(UCase(Trim(srcStr))) - (Len(Trim(strngCondn)) - 1)) = UCase(Trim(strngCondn)) Then
                                condnstatus = TrueVal
                            End If
                        End If
                End Select
                ' Results stay in column 6 only until the expression below is built; then they are
                ' cleared.
                msfgcondn.TextMatrix(Rw, 6) = condnstatus
            End If
        Next

        ' With no comparison rows there is nothing to filter on, so the row passes.
        If bnewcondn = False Then
            ChkCondition_GST = 1
            Exit Function
        Else
            ' Makes sure the expression opens with a bracket; this writes into the condition grid
            ' and stays there for later calls.
            If msfgcondn.TextMatrix(1, 0) = "" Then msfgcondn.TextMatrix(1, 0) = "("

            For Rw = 1 To msfgcondn.Rows - 1
                ' If column 0 holds brackets and connectors, this builds text such as "(" &
                ' TrueVal & "AND" & FalseVal. Rows skipped above add only what their columns 0 and
                ' 6 already hold.
                msgstring = msgstring & msfgcondn.TextMatrix(Rw, 0) & msfgcondn.TextMatrix(Rw, 6)
            Next Rw
            For Rw = 1 To msfgcondn.Rows - 1
                msfgcondn.TextMatrix(Rw, 6) = ""
            Next
            ' parCnt counts "(" and parOpenCnt counts ")" by comparing lengths after removal; for
            ' example, "((x)" gives 2 and 1.
            parCnt = Len(msgstring) - Len(Replace(msgstring, "(", ""))
            parOpenCnt = Len(msgstring) - Len(Replace(msgstring, ")", ""))
            diffPar = parCnt - parOpenCnt
            ' Surplus closers make the row fail without hiding or moving it; missing closers are
            ' padded with ")" at the end.
            If diffPar < 0 Then
                ChkCondition_GST = False
                Exit Function
            Else
                While diffPar > 0
                    msgstring = msgstring + ")"
                    diffPar = diffPar - 1
                End While
            End If
        End If
        ' The extra outer pair gives EvalauteCondn one outermost group, and evaluating that group
        ' ends its loop.
        msgstring = "(" & msgstring & ")"
        If (EvalauteCondn(msgstring)) = TrueVal Then
            ChkCondition_GST = 1
            Exit Function
        Else
            ' With only_conditn_check the caller wants only the verdict, so the failing row stays
            ' in place and 0 is returned.
            If only_conditn_check Then Exit Function
            ' HideSrcRows = 1 keeps the row but hides it with zero height; otherwise it is moved
            ' to msfgtemp, which must then be supplied.
            If HideSrcRows = 1 Then
                MsfgSource.RowHeight(SourceRow) = 0
            Else
                MoveCondnNotMatchingRowsToTempGrd(MsfgSource, msfgtemp, SourceRow, StartRow)
            End If
            ChkCondition_GST = False
            Exit Function
        End If

errHand:
        ' Runtime errors are logged, and the function returns its default of 0.
        msglog(Err.Description & Space(10) & "ChkCondition_GST", False, True)
    End Function


    ''' <summary>
    ''' Appends a copy of source row Rownum, with its text, height and per-cell back colour, to the
    ''' end of msfgDest, then takes a row out of the source grid.
    ''' </summary>
    Private Sub MoveCondnNotMatchingRowsToTempGrd(ByRef MsfgSource As AxwingridCAERPV1.Axwingrid, ByRef msfgDest As AxwingridCAERPV1.Axwingrid, ByRef Rownum As Integer, Optional ByRef StartRow As Integer = 0)
        On Error GoTo errhand
        Dim k As Integer
        ' Matching column counts let every source column be copied by the same index.
        msfgDest.Cols = MsfgSource.Cols
        msfgDest.AddItem("")



        msfgDest.RowHeight(msfgDest.Rows - 1) = MsfgSource.RowHeight(Rownum)


        For k = 0 To MsfgSource.Cols - 1

            ' Row and Col are set on both grids because CellBackColor reads and writes the current
            ' cell.
            msfgDest.Row = msfgDest.Rows - 1
            msfgDest.Col = k
            MsfgSource.Row = Rownum
            MsfgSource.Col = k
            msfgDest.TextMatrix(msfgDest.Rows - 1, k) = MsfgSource.TextMatrix(Rownum, k)
            msfgDest.CellBackColor = MsfgSource.CellBackColor

        Next k
        ' When the source's last row index equals StartRow, the grid is shortened by one row
        ' instead of calling RemoveItem.
        If MsfgSource.Rows - 1 = StartRow Then
            MsfgSource.Rows = MsfgSource.Rows - 1
        Else
            MsfgSource.RemoveItem(Rownum)
        End If
        Exit Sub
errhand:
        msglog(Err.Description & Space(10) & "MoveCondnNotMatchingRowsToTempGrd", False, True)
    End Sub
	
    ''' <summary>
    ''' Reduces a bracketed TrueVal/FalseVal expression from the inside out and returns the value of
    ''' the outermost group. Each pass moves strt past every "(" in turn, so it stops just after the
    ''' last one, whose group holds no further "("; the first ")" after it closes that group. The
    ''' group is replaced by evaluate's result, and scanning restarts after the first "(". For
    ''' example, "((x AND y)OR z)" reduces "x AND y" to r, giving "(r OR z)", and that outermost
    ''' group's result is returned.
    ''' </summary>
    Function EvalauteCondn(ByRef mergstr As String) As String
        On Error GoTo errHand
        Dim inmoststr As String
        Dim par1pos As Integer
        Dim total_templen As Integer
        Dim outstr As String
        outstr = ""
        inmoststr = ""

        Dim strt As Integer
        strt = 1
        total_templen = 0
        ' par1pos marks the outermost opening bracket; reaching the group that starts there ends
        ' the loop.
        par1pos = InStr(1, mergstr, "(", CompareMethod.Binary)
        Dim outerpar1 As Integer
        Dim outerpar2 As Integer

		Do While Trim(mergstr) <> ""
			If InStr(strt, mergstr, "(", CompareMethod.Binary) > 0 Then
                strt = InStr(strt, mergstr, "(", CompareMethod.Binary) + 1
            Else
                total_templen = InStr(strt, mergstr, ")", CompareMethod.Binary)
                ' total_templen is the position of the closing bracket, so a length of
                ' total_templen - strt leaves out both brackets.
                inmoststr = Mid(mergstr, strt, total_templen - strt)

                outstr = evaluate(inmoststr)
                If strt <> par1pos + 1 Then
                    ' Cuts from the group's "(" at strt - 1 through its ")" and splices in the
                    ' result.
                    mergstr = Mid(mergstr, 1, strt - 2) & outstr & Mid(mergstr, total_templen + 1)
                    strt = par1pos + 1
                Else
                    ' The outermost group has been evaluated, so clearing mergstr ends the loop
                    ' with outstr as the answer; mergstr is ByRef, so the caller's string is
                    ' emptied too.
                    mergstr = ""
                End If
            End If
        Loop
        Return outstr
errHand:
        ' Errors are logged, and the function returns without a value.
        msglog(Err.Description & Space(10) & "EvalauteCondn", False, True)
    End Function
    ''' <summary>
    ''' A group containing OR is split at each OR and is true if any part has a TRUE and no FALSE,
    ''' so AND binds before OR. Text with neither is passed through
    ''' unchanged.
    ''' </summary>
    Function evaluate(ByRef inmoststr As String) As String
        On Error GoTo errHand
        ' OR is tested first and matched case-insensitively. For example, TrueVal AND FalseVal OR
        ' TrueVal splits into two parts, and only the second has TrueVal without FalseVal, so the
        ' result is TrueVal.
        If InStr(1, inmoststr, "OR", CompareMethod.Text) > 0 Then
            evaluate = FalseVal
            For Each orpart As String In Split(inmoststr, "OR", -1, CompareMethod.Text)
                If InStr(1, orpart, TrueVal, CompareMethod.Binary) > 0 And InStr(1, orpart, FalseVal, CompareMethod.Binary) = 0 Then
                    evaluate = TrueVal
                End If
            Next
        ElseIf InStr(1, inmoststr, "AND", CompareMethod.Text) > 0 Then
            ' An AND group is false if FalseVal appears anywhere in it.
            If InStr(1, inmoststr, FalseVal, CompareMethod.Binary) > 0 Then
                evaluate = FalseVal
            Else
                evaluate = TrueVal
            End If
        Else
            ' A group holding a single result, such as the outer wrapper after reduction, passes
            ' through as is.
            evaluate = inmoststr
        End If
        Exit Function
errHand:
        msglog(Err.Description & Space(10) & "evaluate", False, True)
    End Function
	
End Module
