' Builds schedule rows in MsfgSch from the trial balance rows in MSFgTrialBalAdj that lie one and
' two levels below a given row. A row's level is the number of dots in its column 11 index. A
' direct child marked "Y" in column 18 opens a group. The group's net current amount is written on
' its last non-narration row once the next direct child, or the end of the scan, closes it. Rows
' two levels down fill the group's inner columns, with the side taken from the group's sign.
' Narration rows carry a "*N" suffix in the index column and are skipped when totals are placed.
' After the scan, SchTotal decides whether a "Balance Carried to" row is added, and the starting
' row's group-end narration follows.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TB_Row is the parent row in MSFgTrialBalAdj. typestr goes into the type column of every
    ''' added row. typeCol ("CR" or "DR") picks the side of the balance row. StrAmount and
    ''' StrOldAmount are rewritten through GetNegetiveAmt when that row is added, so the caller sees
    ''' the converted values. Returns the last trial balance row consumed. For example, a scan from
    ''' row 10 that stops at row 15 returns 14, and a scan that runs to the end of a 20-row grid
    ''' returns 19.
    ''' </summary>
    Private Function SchDRCRLevel2(ByRef TB_Row As Integer, ByRef typestr As String, ByRef typeCol As String, ByRef StrAmount As String, ByRef StrOldAmount As String) As Integer
        ' Any runtime error jumps to the logging handler at the end; rows already added to MsfgSch
        ' stay in the grid.
        On Error GoTo SchDRCRLevel2_Err
        Dim Len_Level2 As Integer
        Dim SrcAlert As String
        Dim Len_Level As Integer
        Dim Len_Tot As Integer
        Dim strCr As String
        Dim opt As String
        Dim Current_amt As String
        Dim CheckCredit_Level1 As Boolean
        Dim I As Integer
        Dim j, lastrow As Integer
        Dim ArrNar() As String
        Dim NarRowNum, ArrNarCount As Integer
        Dim ArrNarOpt As String
        Dim FillAtRow As Integer
        Dim Prev_Curr_Amount As String
        Dim Prev_Old_Amount As String
        Dim prevstrCr As String
        Dim prevIndexCol As Integer
        Dim LastCurRow As Integer
        Dim RoundBSCol As Integer
        Dim TotalRows As Integer
        Dim LngIndex As Integer
        Dim X As Integer
        Dim strNarrOpt As String
        Dim counter As Integer
        Dim k As Integer
        Dim BSCount As Integer
        Dim Len_TB As Integer
        Dim bstotaldrstr As String
        Dim bstotalcrstr As String
        Dim Temp_str, Temp_str2, Temp_str3 As String
        Dim X1, CurYearChildRow As Integer
        Dim parentRow As Integer

        strNarrOpt = ""
        strCr = ""
        prevstrCr = ""
        Erase ArrNar
        ' -1 means no head row is waiting for its group-end narration.
        parentRow = -1
        ' Row count before this call adds anything, so it equals the index of the first row added
        ' here; it is handed to SchTotal at the end.
        TotalRows = MsfgSch.Rows
        ' True while a group head row is open and its total has not yet been written.
        CheckCredit_Level1 = False
        ' Drops the first "+" of the description and one leading "-".
        Temp_str = Replace(MSFgTrialBalAdj.TextMatrix(TB_Row, 6), "+", "", 1, 1)
        If InStr(1, Trim(Temp_str), "-") = 1 Then
            Temp_str = Replace(Temp_str, "-", "", 1, 1)
        End If

        Len_TB = Len(Temp_str) - Len(Trim(Temp_str))
        Len_TB = Len_TB - 8
        '======================================================================================================================
        ' TO CHECK THE CHILD FOR THE NEXT LEVEL
        '  -- Checks for the data which has the string in the current years tb
        '======================================================================================================================

        Len_Level = 0
        ' Level of the parent is its dot count, e.g. "4.2" is 3 characters long and 2 without
        ' dots, giving level 1.
        Temp_str = Trim(MSFgTrialBalAdj.TextMatrix(TB_Row, 11))
        Len_Tot = Len(Temp_str)
        BSCount = Len(Replace(Temp_str, ".", ""))
        Len_TB = Len_Tot - BSCount
        For LngIndex = TB_Row + 1 To MSFgTrialBalAdj.Rows - 1
            ' A row whose index evaluates to 8 ends the scan whatever its level.
            If Val(MSFgTrialBalAdj.TextMatrix(LngIndex, 11)) = 8 Then
                Exit For
            End If
            Temp_str2 = Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 11))

            Len_Tot = Len(Temp_str2)
            BSCount = Len(Replace(Temp_str2, ".", ""))
            Len_Level2 = Len_Tot - BSCount

            ' Any row at or above the parent's level ends the scan (Exit For below), so only the
            ' unbroken block of descendants directly under TB_Row is read.
            If Len_Level2 > Len_TB Then
                ' Rows more than two levels deeper, such as "4.2.1.3.1" under "4.2", add nothing
                ' but do not stop the scan.
                If Len_Level2 <= Len_TB + 2 Then
                    Len_Level = Len_Level + 1
                    ' Writes in this iteration target Rows - 1, the row just added, until
                    ' narration calls append further rows.
                    MsfgSch.AddItem("")
                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTypeCol) = typestr
                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol) = MSFgTrialBalAdj.TextMatrix(LngIndex, 11)
                    CallCheckAndAddArgumentsToBS(MSFgTrialBalAdj, MsfgSch, LngIndex, 21, MsfgSch.Rows - 1, SchOrgNumCol)
                    Temp_str2 = Replace(MSFgTrialBalAdj.TextMatrix(LngIndex, 6), "+", "", 1, 1)
                    If InStr(1, Trim(Temp_str2), "-") = 1 Then
                        Temp_str2 = Replace(Temp_str2, "-", "", 1, 1)
                    End If
                    ' Counts the description's leading and trailing spaces minus 8; the loop below
                    ' then appends Len_Tot + 1 spaces. For example, 11 spaces give 3 and append 4.
                    ' Both 8 and 9 spaces append 2, because 0 is raised to 1. Fewer than 8 spaces
                    ' make Len_Tot negative and append none.
                    Len_Tot = Len(Temp_str2) - Len(Trim(Temp_str2))
                    Len_Tot = Len_Tot - 8
                    If Len_Tot = 0 Then
                        Len_Tot = 1
                    End If

                    While Not Len_Tot < 0
                        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & " "
                        Len_Tot = Len_Tot - 1
                    End While

                    ' NEGATE swaps current debit/credit (columns 8 and 9) and previous
                    ' debit/credit (columns 1 and 2) in MSFgTrialBalAdj itself, so later readers
                    ' of the grid see the swap; a second pass over the same rows swaps them back.
                    If getArgColVal("NEGATE", MSFgTrialBalAdj.TextMatrix(LngIndex, 21)) = "YES" Then
                        Temp_str = MSFgTrialBalAdj.TextMatrix(LngIndex, 9)
                        MSFgTrialBalAdj.TextMatrix(LngIndex, 9) = MSFgTrialBalAdj.TextMatrix(LngIndex, 8)
                        MSFgTrialBalAdj.TextMatrix(LngIndex, 8) = Temp_str
                        Temp_str = MSFgTrialBalAdj.TextMatrix(LngIndex, 2)
                        MSFgTrialBalAdj.TextMatrix(LngIndex, 2) = MSFgTrialBalAdj.TextMatrix(LngIndex, 1)
                        MSFgTrialBalAdj.TextMatrix(LngIndex, 1) = Temp_str
                    End If

                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & Trim(Temp_str2)
                    ' Reformats non-empty current amounts in place before they are read further
                    ' down.
                    If MSFgTrialBalAdj.TextMatrix(LngIndex, 8) <> "" Then
                        MSFgTrialBalAdj.TextMatrix(LngIndex, 8) = CheckForDecimal(MSFgTrialBalAdj.TextMatrix(LngIndex, 8), False, MSFgTrialBalAdj.TextMatrix(LngIndex, 21))
                    End If
                    If MSFgTrialBalAdj.TextMatrix(LngIndex, 9) <> "" Then
                        MSFgTrialBalAdj.TextMatrix(LngIndex, 9) = CheckForDecimal(MSFgTrialBalAdj.TextMatrix(LngIndex, 9), False, MSFgTrialBalAdj.TextMatrix(LngIndex, 21))
                    End If
                    ' Direct child of TB_Row.
                    If Len_Level2 = Len_TB + 1 Then
                        ' A "Y" row is a group head: it first closes any open group, then opens
                        ' its own.
                        If UCase(Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 18))) = "Y" Then
                            If CheckCredit_Level1 = True Then
                                ' Walks back from Rows - 2, because Rows - 1 is the new head row,
                                ' passing over narration rows tagged "*N".
                                For X = MsfgSch.Rows - 2 To 0 Step -1
                                    If InStr(1, MsfgSch.TextMatrix(X, SchTBIndexCol), "*N") = 0 Then
                                        Exit For
                                    End If
                                Next
                                ' The sign of the open group's net amount chooses the credit or
                                ' debit column for its total.
                                If Val(Prev_Curr_Amount) < 0 Then
                                    RoundBSCol = SchCrCol
                                Else
                                    RoundBSCol = SchDrCol
                                End If

                                ' Moves up to the nearest row that is not a schedule heading
                                ' ("#SCHHEAD$" in column 1, case-insensitive) and has text in the
                                ' column just left of the chosen amount column. The total lands
                                ' there; if no such row is found down to row 1, X stays at the row
                                ' found by the previous scan.
                                For X1 = X To 1 Step -1
                                    If InStr(1, Trim(MsfgSch.TextMatrix(X1, 1)), "#SCHHEAD$", vbTextCompare) = 0 AndAlso Trim(MsfgSch.TextMatrix(X1, RoundBSCol - 1)) <> "" Then
                                        X = X1
                                        Exit For
                                    End If
                                Next
                                If Val(Prev_Curr_Amount) < 0 Then
                                    ' A negative net is shown as its absolute value on the credit
                                    ' side, e.g. -750 becomes 750 before CheckForDecimal formats
                                    ' it.
                                    Prev_Curr_Amount = Math.Abs(Val(Prev_Curr_Amount))
                                    Prev_Curr_Amount = CheckForDecimal(Prev_Curr_Amount, False, "")
                                    MsfgSch.TextMatrix(X, SchCrCol) = Prev_Curr_Amount
                                    'for summary report
                                    If SchCrCol1 > 0 Then
                                        ' The "#INLINE$" tag with the inner credit column number
                                        ' is added only when that inner column exists (greater
                                        ' than 0).
                                        MsfgSch.TextMatrix(X, SchOrgNumCol) = MsfgSch.TextMatrix(X, SchOrgNumCol) & "#INLINE$" & SchCrCol1 & "|"
                                    End If
                                    ' Selecting the cell is what makes the CellForeColor
                                    ' assignment below apply to it.
                                    MsfgSch.Row = X
                                    MsfgSch.RowSel = X
                                    MsfgSch.Col = SchCrCol
                                    MsfgSch.ColSel = SchCrCol
                                Else
                                    Prev_Curr_Amount = CheckForDecimal(Prev_Curr_Amount, False, "")
                                    'for summary report
                                    If Trim(Prev_Curr_Amount) <> "" Then
                                        MsfgSch.TextMatrix(X, SchDrCol) = Prev_Curr_Amount
                                    Else
                                        ' An empty formatted total is replaced by
                                        ' SchEmptyAmountMakeZero, using the argument column of the
                                        ' row now being read, the new head, for column 8.
                                        MsfgSch.TextMatrix(X, SchDrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(LngIndex, 21), 8)
                                    End If
                                    If SchDrCol1 > 0 Then
                                        MsfgSch.TextMatrix(X, SchOrgNumCol) = MsfgSch.TextMatrix(X, SchOrgNumCol) & "#INLINE$" & SchDrCol1 & "|"
                                    End If
                                    MsfgSch.Row = X
                                    MsfgSch.RowSel = X
                                    MsfgSch.Col = SchDrCol
                                    MsfgSch.ColSel = SchDrCol

                                End If
                                ' added on 18-05-2004
                                MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                                'ended here
                                CheckCredit_Level1 = False
                                ' A deferred group-end narration from the closed group's head is
                                ' placed relative to NarRowNum.
                                If parentRow <> -1 Then
                                    ArrNarOpt = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.TextMatrix(parentRow, 21)))
                                    strNarrOpt = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.TextMatrix(parentRow, 21)))

                                    AddNarrationSChEnd(MsfgSch, ArrNarOpt, strNarrOpt, NarrationOptionGrpEnd, NarRowNum, typestr, MsfgSch.Rows - 1, Trim(MSFgTrialBalAdj.TextMatrix(parentRow, 11)) & "*N", False)
                                End If
                                parentRow = -1
                            End If
                            ' Opens the group for this head row; the state set below is used by
                            ' its grandchildren and by the next close.
                            CheckCredit_Level1 = True
                            ' Remembered so the first grandchild can restyle this head row and
                            ' clear its previous-year cells.
                            LastCurRow = MsfgSch.Rows - 1
                            ' Counts the grandchildren of this group; only the first one triggers
                            ' the restyling further down.
                            counter = 0
                            ' Net current amount is debit minus credit, e.g. 500 and 200 give 300,
                            ' a debit group.
                            Prev_Curr_Amount = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 8)), True))
                            Current_amt = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 9)), True))
                            Prev_Curr_Amount = CStr(Val(Prev_Curr_Amount) - Val(Current_amt))
                            ' Commas are removed first because Val stops at a comma: "1,200" would
                            ' read as 1.
                            Prev_Old_Amount = CStr(Val(Replace(MSFgTrialBalAdj.TextMatrix(LngIndex, 1), ",", "")) - Val(Replace(MSFgTrialBalAdj.TextMatrix(LngIndex, 2), ",", "")))

                            ' The previous-year net goes onto the head row straight away, as an
                            ' absolute value when negative; it is cleared again if the group gets
                            ' grandchildren.
                            If Val(Prev_Old_Amount) < 0 Then
                                MsfgSch.TextMatrix(LastCurRow, PrevSchCrCol) = Math.Abs(Val(Prev_Old_Amount))
                            Else
                                MsfgSch.TextMatrix(LastCurRow, PrevSchDrCol) = Prev_Old_Amount

                            End If


                            ' j is the inner column grandchildren write into, and strCr fixes the
                            ' direction they are netted in. Both follow the head's current sign,
                            ' and zero counts as debit.
                            If Val(Prev_Curr_Amount) < 0 Then
                                j = SchCrCol1
                                strCr = "CR"
                            Else
                                j = SchDrCol1
                                strCr = "DR"
                            End If


                            If Val(Prev_Old_Amount) < 0 Then
                                prevIndexCol = PrevSchCrCol
                                prevstrCr = "CR"
                            Else
                                prevIndexCol = PrevSchDrCol
                                prevstrCr = "DR"
                            End If
                            parentRow = -1

                            ArrNarOpt = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 21)))
                            strNarrOpt = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 21)))

                            ' Narration is added only when both the option and the text are
                            ' present. Options other than below-name and along-with-desc are
                            ' deferred: parentRow and NarRowNum keep the head row and the last
                            ' schedule row for AddNarrationSChEnd when the group closes.
                            If Trim(strNarrOpt) <> "" And Trim(ArrNarOpt) <> "" Then

                                Call AddNarrationSChBelow(MsfgSch, ArrNarOpt, strNarrOpt, typestr, Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 11)) & "*N", False)
                                If UCase(Trim(strNarrOpt)) <> NarrationOptionBelowName And UCase(Trim(strNarrOpt)) <> NarrationOptionAlongWithDesc Then
                                    parentRow = LngIndex
                                    NarRowNum = MsfgSch.Rows - 1

                                End If
                            End If

                            ' Only when the previous-year net is non-zero, CheckForCurYearChild
                            ' may return a row. LngIndex then jumps to it and Next resumes one row
                            ' later, so the rows in between get no schedule rows.
                            If Val(Prev_Old_Amount) <> 0 Then

                                CurYearChildRow = CheckForCurYearChild(MSFgTrialBalAdj, LngIndex, Len_Level2)
                                If CurYearChildRow <> -1 Then
                                    LngIndex = CurYearChildRow
                                End If
                            End If
                        ElseIf UCase(Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 18))) = "N" Then 'extra added 18 coz dt 13290

                            ' Plain direct child: its own debit and credit are copied without
                            ' netting. FillAtRow keeps its row before narration rows are appended
                            ' and is used as the group-end narration position below.
                            FillAtRow = MsfgSch.Rows - 1
                            If Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 8)) <> "" Then
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 8))
                            Else
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(LngIndex, 21), 8)
                            End If
                            If Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 9)) <> "" Then
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol) = Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 9))
                            Else
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(LngIndex, 21), 9)
                            End If

                            If Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 1)) <> "" Then
                                ' Previous-year amounts pass through Val after comma removal, so
                                ' they are written as unformatted numbers.
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol) = Val(Replace(MSFgTrialBalAdj.TextMatrix(LngIndex, 1), ",", ""))
                            Else
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(LngIndex, 21), 1)
                            End If
                            If Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 2)) <> "" Then
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchCrCol) = Val(Replace(MSFgTrialBalAdj.TextMatrix(LngIndex, 2), ",", ""))
                            Else
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchCrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(LngIndex, 21), 2)
                            End If

                            ArrNarOpt = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 21)))
                            strNarrOpt = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 21)))
                            ' Plain children pass True to AddNarrationSChBelow, heads pass False.
                            Call AddNarrationSChBelow(MsfgSch, ArrNarOpt, strNarrOpt, typestr, Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 11)) & "*N", True)
                            ' A plain direct child also closes any open group, with the same steps
                            ' as for a new head.
                            If CheckCredit_Level1 = True Then

                                For X = MsfgSch.Rows - 2 To 0 Step -1
                                    If InStr(1, MsfgSch.TextMatrix(X, SchTBIndexCol), "*N") = 0 Then
                                        Exit For
                                    End If
                                Next

                                If Val(Prev_Curr_Amount) < 0 Then
                                    RoundBSCol = SchCrCol
                                Else
                                    RoundBSCol = SchDrCol
                                End If
                                For X1 = X To 1 Step -1
                                    If InStr(1, Trim(MsfgSch.TextMatrix(X1, 1)), "#SCHHEAD$", vbTextCompare) = 0 AndAlso Trim(MsfgSch.TextMatrix(X1, RoundBSCol - 1)) <> "" Then
                                        X = X1
                                        Exit For
                                    End If
                                Next
                                If Val(Prev_Curr_Amount) < 0 Then
                                    Prev_Curr_Amount = Math.Abs(Val(Prev_Curr_Amount))
                                    Prev_Curr_Amount = CheckForDecimal(Prev_Curr_Amount, False, "")
                                    MsfgSch.TextMatrix(X, SchCrCol) = Prev_Curr_Amount
                                    'for summary report
                                    If SchCrCol1 > 0 Then
                                        MsfgSch.TextMatrix(X, SchOrgNumCol) = MsfgSch.TextMatrix(X, SchOrgNumCol) & "#INLINE$" & SchCrCol1 & "|"
                                    End If
                                    MsfgSch.Row = X
                                    MsfgSch.RowSel = X


                                    MsfgSch.Col = SchCrCol
                                    MsfgSch.ColSel = SchCrCol

                                Else
                                    Prev_Curr_Amount = CheckForDecimal(Prev_Curr_Amount, False, "")
                                    'for summary report
                                    If Trim(Prev_Curr_Amount) <> "" Then
                                        MsfgSch.TextMatrix(X, SchDrCol) = Prev_Curr_Amount
                                    Else
                                        MsfgSch.TextMatrix(X, SchDrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(LngIndex, 21), 8)
                                    End If
                                    If SchDrCol1 > 0 Then
                                        MsfgSch.TextMatrix(X, SchOrgNumCol) = MsfgSch.TextMatrix(X, SchOrgNumCol) & "#INLINE$" & SchDrCol1 & "|"
                                    End If
                                    MsfgSch.Row = X
                                    MsfgSch.RowSel = X

                                    MsfgSch.Col = SchDrCol
                                    MsfgSch.ColSel = SchDrCol

                                End If
                                MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                                CheckCredit_Level1 = False
                                If parentRow <> -1 Then
                                    ArrNarOpt = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.TextMatrix(parentRow, 21)))
                                    strNarrOpt = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.TextMatrix(parentRow, 21)))
                                    ' The group-end narration is anchored at the plain child's
                                    ' row, not at the last row of the grid.
                                    AddNarrationSChEnd(MsfgSch, ArrNarOpt, strNarrOpt, NarrationOptionGrpEnd, NarRowNum, typestr, FillAtRow, Trim(MSFgTrialBalAdj.TextMatrix(parentRow, 11)) & "*N", False)
                                End If

                                parentRow = -1
                            End If
                        End If
                    ElseIf (Len_Level2 = Len_TB + 2) Then
                        ' Grandchild amounts are netted in the group's direction, so they come out
                        ' positive when they agree with it. For example, in a CR group with credit
                        ' 400 and debit 100, 300 goes to SchCrCol1.
                        If UCase(strCr) = "DR" Then
                            Temp_str2 = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 8)), True))
                            Temp_str3 = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 9)), True))
                        ElseIf UCase(strCr) = "CR" Then
                            Temp_str2 = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 9)), True))
                            Temp_str3 = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 8)), True))

                        End If

                        ' The two strings are subtracted through implicit numeric conversion,
                        ' which Option Strict Off allows.
                        Current_amt = Temp_str2 - Temp_str3
                        If Val(Current_amt) < 0 Then Current_amt = CheckForDecimal(Current_amt, False, "") Else Current_amt = CheckForDecimal(Current_amt, False, "")
                        If Current_amt <> "" Then
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, j) = Current_amt
                        Else
                            ' An empty amount is replaced by SchEmptyAmountMakeZero for column 8
                            ' in a DR group, or column 9 otherwise.
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, j) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(LngIndex, 21), IIf(UCase(strCr) = "DR", 8, 9))
                        End If

                        ' Previous-year amounts are netted the same way, following the direction
                        ' taken from the head's previous-year sign.
                        If UCase(prevstrCr) = "DR" Then
                            Temp_str2 = Val(Replace(MSFgTrialBalAdj.TextMatrix(LngIndex, 1), ",", ""))
                            Temp_str3 = Val(Replace(MSFgTrialBalAdj.TextMatrix(LngIndex, 2), ",", ""))
                        ElseIf UCase(prevstrCr) = "CR" Then
                            Temp_str2 = Val(Replace(MSFgTrialBalAdj.TextMatrix(LngIndex, 2), ",", ""))
                            Temp_str3 = Val(Replace(MSFgTrialBalAdj.TextMatrix(LngIndex, 1), ",", ""))

                        End If

                        Current_amt = Temp_str2 - Temp_str3
                        If Val(Current_amt) < 0 Then
                            ' A negative previous net is passed through GetNegetiveAmt with False
                            ' before display.
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, prevIndexCol) = GetNegetiveAmt(Current_amt, False)
                        Else

                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, prevIndexCol) = Current_amt


                        End If


                        ArrNarOpt = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 21)))
                        strNarrOpt = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 21)))
                        Call AddNarrationSChBelow(MsfgSch, ArrNarOpt, strNarrOpt, typestr, Trim(MSFgTrialBalAdj.TextMatrix(LngIndex, 11)) & "*N", True)

                        counter = counter + 1
                        ' On the first grandchild, the whole head row from column 0 to Cols - 1
                        ' gets the fore colour and the "#ISGRP$YES|" tag. Its previous-year cells
                        ' are cleared, since the previous figures now sit on the grandchild rows.
                        If counter = 1 Then
                            MsfgSch.Row = LastCurRow
                            MsfgSch.Col = 0
                            MsfgSch.ColSel = MsfgSch.Cols - 1
                            MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                            MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                            MsfgSch.TextMatrix(LastCurRow, SchOrgNumCol) = MsfgSch.TextMatrix(LastCurRow, SchOrgNumCol) & "#ISGRP$YES|"
                            MsfgSch.TextMatrix(LastCurRow, PrevSchCrCol) = ""
                            MsfgSch.TextMatrix(LastCurRow, PrevSchDrCol) = ""
                        End If
                    End If
                End If
            Else
                ' First row at or above the parent's level: the block of descendants has ended.
                Exit For
            End If

        Next LngIndex
        ' Closes a group still open when the scan ends; this scan starts at Rows - 1 because no
        ' new head row follows.
        If CheckCredit_Level1 = True Then
            For X = MsfgSch.Rows - 1 To 0 Step -1
                If InStr(1, MsfgSch.TextMatrix(X, SchTBIndexCol), "*N") = 0 Then
                    Exit For
                End If
            Next

            If Val(Prev_Curr_Amount) < 0 Then
                RoundBSCol = SchCrCol
            Else
                RoundBSCol = SchDrCol
            End If

            For X1 = X To 1 Step -1
                If InStr(1, Trim(MsfgSch.TextMatrix(X1, 1)), "#SCHHEAD$", vbTextCompare) = 0 AndAlso Trim(MsfgSch.TextMatrix(X1, RoundBSCol - 1)) <> "" Then
                    X = X1
                    Exit For
                End If
            Next
            If Val(Prev_Curr_Amount) < 0 Then
                Prev_Curr_Amount = Math.Abs(Val(Prev_Curr_Amount))
                Prev_Curr_Amount = CheckForDecimal(Prev_Curr_Amount, False, "")
                MsfgSch.TextMatrix(X, SchCrCol) = Prev_Curr_Amount
                'for summary report
                If SchCrCol1 > 0 Then
                    MsfgSch.TextMatrix(X, SchOrgNumCol) = MsfgSch.TextMatrix(X, SchOrgNumCol) & "#INLINE$" & SchCrCol1 & "|"
                End If
                MsfgSch.Row = X
                MsfgSch.Col = SchCrCol
                MsfgSch.ColSel = SchCrCol

            Else
                Prev_Curr_Amount = CheckForDecimal(Prev_Curr_Amount, False, "")
                'for summary report
                If Trim(Prev_Curr_Amount) <> "" Then
                    MsfgSch.TextMatrix(X, SchDrCol) = Prev_Curr_Amount
                Else
                    MsfgSch.TextMatrix(X, SchDrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(LngIndex, 21), 8)
                End If
                If SchDrCol1 > 0 Then
                    MsfgSch.TextMatrix(X, SchOrgNumCol) = MsfgSch.TextMatrix(X, SchOrgNumCol) & "#INLINE$" & SchDrCol1 & "|"
                End If
                MsfgSch.Row = X
                MsfgSch.Col = SchDrCol
                MsfgSch.ColSel = SchDrCol
            End If
            ' added on 18-05-2004
            MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            'ended here
            CheckCredit_Level1 = False
            If parentRow <> -1 Then
                ArrNarOpt = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.TextMatrix(parentRow, 21)))
                strNarrOpt = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.TextMatrix(parentRow, 21)))
                ' Here the group-end narration is positioned at MsfgSch.Rows, past the last row.
                AddNarrationSChEnd(MsfgSch, ArrNarOpt, strNarrOpt, NarrationOptionGrpEnd, NarRowNum, typestr, MsfgSch.Rows, Trim(MSFgTrialBalAdj.TextMatrix(parentRow, 11)) & "*N", False)
            End If
            parentRow = -1
        End If
        'Total values of added schedule items
        SchDRCRLevel2 = LngIndex - 1

        ' And does not short-circuit, but SchTotal is called first, so it runs on every pass. The
        ' balance row is added only if it returns True and the last row then holds positive debit
        ' and credit values.
        If SchTotal(TotalRows, SchDrCol, SchCrCol, PrevSchDrCol, PrevSchCrCol, typestr) = True And Val(MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol)) > 0 And Val(MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol)) > 0 Then

            MsfgSch.AddItem("")
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = " Balance Carried to " & typestr
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTypeCol) = typestr
            ' Rewrites the caller's ByRef amounts before they are used.
            StrAmount = GetNegetiveAmt(StrAmount, True)
            StrOldAmount = GetNegetiveAmt(StrOldAmount, True)
            Dim tempBSArrayAmt As String
            Dim tempBSArrayAmt1 As String
            ' NEGATE on the parent row flips the sign of both balance amounts.
            If getArgColVal("NEGATE", MSFgTrialBalAdj.TextMatrix(TB_Row, 21)) = "YES" Then
                tempBSArrayAmt = -1 * Val(StrAmount)
                tempBSArrayAmt1 = -1 * Val(StrOldAmount)
            Else
                tempBSArrayAmt = Val(StrAmount)
                tempBSArrayAmt1 = Val(StrOldAmount)
            End If


            ' Positive amounts stay on the typeCol side and others go to the opposite side. For
            ' example, typeCol "DR" with -2500 is not above zero, so 2500 goes to SchCrCol.
            If UCase(typeCol) = "CR" Then
                If CDbl(tempBSArrayAmt) > 0 Then
                    BSCount = SchCrCol
                Else
                    BSCount = SchDrCol
                End If
            ElseIf UCase(typeCol) = "DR" Then
                If CDbl(tempBSArrayAmt) > 0 Then
                    BSCount = SchDrCol
                Else
                    BSCount = SchCrCol
                End If
            End If


            ' Only the absolute value is shown, formatted by CheckForDecimal.
            tempBSArrayAmt = Math.Abs(CDbl(tempBSArrayAmt))
            tempBSArrayAmt = CheckForDecimal(tempBSArrayAmt, False, "")

            MsfgSch.TextMatrix(MsfgSch.Rows - 1, BSCount) = tempBSArrayAmt

            If UCase(typeCol) = "CR" Then

                If CDbl(tempBSArrayAmt1) > 0 Then
                    BSCount = PrevSchCrCol
                Else
                    BSCount = PrevSchDrCol
                End If
            ElseIf UCase(typeCol) = "DR" Then
                If CDbl(tempBSArrayAmt1) > 0 Then
                    BSCount = PrevSchDrCol
                Else
                    BSCount = PrevSchCrCol
                End If

            End If
            ' The previous-year balance is written as an absolute value without CheckForDecimal
            ' formatting.
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, BSCount) = CStr(Math.Abs(CDbl(tempBSArrayAmt1)))

            'Total row display colour
            MsfgSch.Row = MsfgSch.Rows - 1
            ' Selects the whole balance row so the colour applies across every column.
            MsfgSch.RowSel = MsfgSch.Rows - 1
            MsfgSch.Col = 0
            MsfgSch.ColSel = MsfgSch.Cols - 1
            MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        ' The starting row's own narration is read last, so group-end text comes after all of its
        ' children and the balance row.
        ArrNarOpt = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.TextMatrix(TB_Row, 21)))
        strNarrOpt = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.TextMatrix(TB_Row, 21)))

        '====================Adding Narration===================================================================================
        If UCase(Trim(strNarrOpt)) = NarrationOptionGrpEnd And Trim(ArrNarOpt) <> "" Then
            ' GetNarrationStringArr fills ArrNar with one entry per narration line, and each entry
            ' gets its own row. The "*N" suffix on the index column lets the backward scans treat
            ' these rows as narration.
            Call GetNarrationStringArr(Trim(ArrNarOpt), ArrNar, strNarrOpt)
            For k = 0 To UBound(ArrNar)
                MsfgSch.AddItem("")
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = ""
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & ArrNar(k)
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTypeCol) = typestr
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol) = Trim(MSFgTrialBalAdj.TextMatrix(TB_Row, 11)) & "*N"

                MsfgSch.Row = MsfgSch.Rows - 1
                MsfgSch.Col = SchDespCol
                MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                ' Only the description cell of each narration row gets the colour and the 8-point
                ' font.
                MsfgSch.CellFontSize = 8


            Next

        End If

        ' Keeps the normal path out of the error handler below.
        Exit Function
SchDRCRLevel2_Err:
        ' Logs the error with the function name. If the return value has not been assigned yet,
        ' the function returns 0.
        msglog(Err.Description & Space(10) & "SchDRCRLevel2", False, True)

    End Function

End Class
