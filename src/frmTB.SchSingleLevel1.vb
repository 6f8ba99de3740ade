' Builds one group of a schedule grid from a trial balance grid. Starting at a group header row,
' it walks the following trial-balance rows and copies each direct child that has any amount into
' MsfgSch, with an indented description, a net current amount, a previous amount and narration
' rows taken from column 21 arguments. After the walk it closes the group with a total row when
' more than one child counts toward the total, or else tags the last row, then appends the
' header's own group-end narration. The debit and credit columns of the source grid are rewritten
' in normalized form along the way, and the return value tells the caller where the group ended.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' typeCol of "CR" or "DR", in any case, decides which of columns 8/9 and 1/2 act as credit.
    ''' StrAmount and StrOldAmount are the group totals written to the closing row, and StrAmount is
    ''' handed back to the caller in normalized form.
    ''' </summary>
    Private Function SchSingleLevel1(ByRef TB_Row As Integer, ByRef typestr As String, ByRef typeCol As String, ByRef StrAmount As String, ByRef ShowNegative As String, ByRef StrOldAmount As String) As Integer
        On Error GoTo ERR_TV
        Dim brem, bsum, Cindent, Rindent, RowInGrpCount As Integer
        Dim StrArr() As String
        Dim CreditCol, DebitCol, SingleCrCol, SingleDrCol As Integer
        Dim TbNameStr, TbShowOption As String
        Dim v, nextRow As Integer
        Dim totstr As String
        ' For "CR" the net amount is column 9 minus column 8, and for "DR" it is column 8 minus
        ' column 9; the previous-year columns 1 and 2 swap the same way.
        If VB.UCase(typeCol) = "CR" Then
            CreditCol = 8
            DebitCol = 9
            SingleCrCol = 2
            SingleDrCol = 1
        ElseIf VB.UCase(typeCol) = "DR" Then
            CreditCol = 9
            DebitCol = 8
            SingleDrCol = 2
            SingleCrCol = 1
        End If
        Dim ActSch_Row As Integer
        Dim tempMinus As String
        ' Row count at entry; ActSch_Row - 1 is the last schedule row that existed before this
        ' group and is passed to the negative-amount handler.
        ActSch_Row = MsfgSch.Rows
        Dim StrDr As String
        Dim StrCr As String
        Dim y As Integer
        tempMinus = Replace(MSFgTrialBalAdj.TextMatrix(TB_Row, 6), "+", "", 1, 1)
        If InStr(1, Trim(tempMinus), "-") = 1 Then
            tempMinus = Replace(tempMinus, "-", "", 1, 1)
        End If
        Rindent = Len(tempMinus) - Len(Trim(tempMinus))
        Rindent = Rindent - 8
        RowInGrpCount = 0
        Dim TBStr As String
        ' Group depth is the number of dots in the column 11 index. For example, "3.2" gives
        ' Cindent 1, and its direct children such as "3.2.4" give 2.
        tempMinus = Trim(MSFgTrialBalAdj.TextMatrix(TB_Row, 11))
        brem = Len(tempMinus)
        bsum = Len(Replace(tempMinus, ".", ""))
        Cindent = brem - bsum
        ' The walk ends at the first row whose column 11 value is 8 or whose depth is not deeper
        ' than the header, so only the header's subtree is scanned.
        For nextRow = TB_Row + 1 To MSFgTrialBalAdj.Rows - 1
            If Val(MSFgTrialBalAdj.TextMatrix(nextRow, 11)) = 8 Then
                Exit For
            End If
            TBStr = Trim(MSFgTrialBalAdj.TextMatrix(nextRow, 11))
            brem = Len(TBStr)
            bsum = Len(Replace(TBStr, ".", ""))
            y = brem - bsum 'y is the cindent of nextrow
            If y > Cindent Then
                ' Grandchildren and deeper rows are passed over without output; only rows exactly
                ' one level below the header are listed.
                If y = Cindent + 1 Then
                    ' A child with all four amount cells blank is skipped and adds nothing to the
                    ' schedule.
                    If Trim(MSFgTrialBalAdj.TextMatrix(nextRow, DebitCol)) <> "" Or Trim(MSFgTrialBalAdj.TextMatrix(nextRow, CreditCol)) <> "" Or Trim(MSFgTrialBalAdj.TextMatrix(nextRow, 2)) <> "" Or Trim(MSFgTrialBalAdj.TextMatrix(nextRow, 1)) <> "" Then
                        MsfgSch.AddItem("")
                        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTypeCol) = typestr
                        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol) = MSFgTrialBalAdj.TextMatrix(nextRow, 11)
                        CallCheckAndAddArgumentsToBS(MSFgTrialBalAdj, MsfgSch, nextRow, 21, MsfgSch.Rows - 1, SchOrgNumCol)
                        ' Rows marked AVOIDAMTINTOTAL = YES are still listed but don't count
                        ' toward RowInGrpCount, so they alone can't trigger the total row.
                        If getArgColVal("AVOIDAMTINTOTAL", MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol)) <> "YES" Then
                            RowInGrpCount = RowInGrpCount + 1
                        End If
                        ' The column 6 description carries its indent as leading spaces, possibly
                        ' behind a sign. The first "+" is removed and a leading "-" is stripped,
                        ' so only spaces remain to be counted.
                        tempMinus = Replace(MSFgTrialBalAdj.TextMatrix(nextRow, 6), "+", "", 1, 1)
                        If InStr(1, Trim(tempMinus), "-") = 1 Then
                            tempMinus = Replace(tempMinus, "-", "", 1, 1)
                        End If
                        ' The indent is leading spaces minus 8, with 0 raised to 1, and the loop
                        ' writes indent+1 spaces. So 10 leading spaces give 3, 8 or 9 give 2, and
                        ' fewer than 8 give none.
                        brem = Len(tempMinus) - Len(Trim(tempMinus))
                        brem = brem - 8
                        If brem = 0 Then
                            brem = 1
                        End If
                        While brem >= 0
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & " "
                            brem = brem - 1
                        End While
                        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & Trim(tempMinus)
                        ' The normalized debit and credit are written back into the trial balance
                        ' grid before being read again, so the source grid changes.
                        MSFgTrialBalAdj.TextMatrix(nextRow, DebitCol) = CheckForDecimal(MSFgTrialBalAdj.TextMatrix(nextRow, DebitCol), False, "")
                        MSFgTrialBalAdj.TextMatrix(nextRow, CreditCol) = CheckForDecimal(MSFgTrialBalAdj.TextMatrix(nextRow, CreditCol), False, "")

                        ' For example, if the converted debit is 1000 and the credit 250, the net
                        ' is 750. A negative net is formatted without the row's arguments, a
                        ' non-negative one with them.
                        StrDr = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(nextRow, DebitCol)), True))
                        StrCr = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(nextRow, CreditCol)), True))
                        tempMinus = Val(StrDr) - Val(StrCr)
                        If Val(tempMinus) < 0 Then
                            tempMinus = CheckForDecimal(tempMinus, False, "")
                        Else
                            tempMinus = CheckForDecimal(tempMinus, False, MSFgTrialBalAdj.TextMatrix(nextRow, 21))
                        End If
                        ' An empty formatted amount is replaced through SchEmptyAmountMakeZero
                        ' with 8, and a second attempt with 9 is made when that first result isn't
                        ' "0".
                        If Trim(tempMinus) <> "" Then
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchRsCol) = tempMinus
                        Else
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchRsCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(nextRow, 21), 8)
                            If MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchRsCol) <> "0" Then
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchRsCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(nextRow, 21), 9)
                            End If
                        End If
                        ' The previous amount is the type's credit-side column minus its
                        ' debit-side column among columns 1 and 2, falling back to
                        ' SchEmptyAmountMakeZero with 1 when blank.
                        totstr = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(nextRow, SingleCrCol)), True)) - Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(nextRow, SingleDrCol)), True))
                        If Trim(GetNegetiveAmt(totstr, False)) <> "" Then
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol) = GetNegetiveAmt(totstr, False)
                        Else
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(nextRow, 21), 1)
                        End If

                        ' Narration text and option come from the child's column 21 arguments and
                        ' are also appended as tags to the row's SchOrgNumCol.
                        TbNameStr = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.TextMatrix(nextRow, 21)))
                        TbShowOption = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.TextMatrix(nextRow, 21)))
                        If Trim(TbNameStr) <> "" And Trim(TbShowOption) <> "" Then
                            GetNarrationStringArr(Trim(TbNameStr), StrArr, TbShowOption)
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & "#NARRTEXT$" & Trim(TbNameStr) & _
                                    "|#NARROPT$" & Trim(TbShowOption) & "|"
                            If VB.UCase(Trim(TbShowOption)) = NarrationOptionBelowName Or VB.UCase(Trim(TbShowOption)) = NarrationOptionGrpEnd Then
                                For v = 0 To UBound(StrArr)
                                    MsfgSch.AddItem("")
                                    ' Rows - 2 - v is the child row, because v narration rows have
                                    ' already been added after it. Each narration line gets one
                                    ' more space than the child's indent, or 2 spaces when the
                                    ' child has none.
                                    brem = Len(MsfgSch.TextMatrix(MsfgSch.Rows - 2 - v, SchDespCol)) - Len(Trim(MsfgSch.TextMatrix(MsfgSch.Rows - 2 - v, SchDespCol)))
                                    If brem = 0 Then
                                        brem = 1
                                    End If
                                    While brem >= 0
                                        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & " "
                                        brem = brem - 1
                                    End While
                                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & StrArr(v)
                                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTypeCol) = typestr
                                    ' The "*N" suffix on the index marks the row as narration
                                    ' rather than an account.
                                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol) = Trim(MSFgTrialBalAdj.TextMatrix(nextRow, 11)) & "*N"
                                    MsfgSch.Row = MsfgSch.Rows - 1
                                    MsfgSch.Col = SchDespCol
                                    MsfgSch.CellFontSize = 8
                                Next
                            ElseIf VB.UCase(Trim(TbShowOption)) = NarrationOptionAlongWithDesc Then
                                ' Only the first narration line is used for this option, appended
                                ' directly after the description.
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & StrArr(0)
                            End If
                        End If
                        ' Negative handling applies only when the caller passes "LESS" and the
                        ' header is at depth 1. It receives the net amount with commas removed and
                        ' the schedule's last row at call time.
                        If ShowNegative = "LESS" And Cindent = 1 Then 'For HandelNegetive Amount in Schedule
                            Call HandleNegativeAccountInSCHL(MsfgSch, SchDespCol, SchRsCol, PrevSchDrCol, MsfgSch.Rows - 1, Replace(tempMinus, ",", ""), "SCHSINGLE1", ActSch_Row - 1, typestr, MSFgTrialBalAdj.TextMatrix(nextRow, 11))
                        End If
                    End If
                End If
            Else
                Exit For
            End If
        Next nextRow
        ' After Exit For, nextRow is the stopping row; after a full loop it is Rows. Either way,
        ' nextRow - 1 is the last trial-balance row belonging to the group.
        SchSingleLevel1 = nextRow - 1
        ' A separate total row is added only for two or more counted children. With exactly one,
        ' the last schedule row is tagged as a group total instead, and with none nothing is
        ' added.
        If RowInGrpCount > 1 Then
            MsfgSch.AddItem("")
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = ""
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTypeCol) = typestr
            ' Both branches format the total the same way, and the normalized value goes back to
            ' the caller through ByRef.
            StrAmount = GetNegetiveAmt(StrAmount, True)
            If Val(StrAmount) < 0 Then
                StrAmount = CheckForDecimal(StrAmount, False, "")
            Else
                StrAmount = CheckForDecimal(StrAmount, False, "")
            End If
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol) = GetNegetiveAmt(StrOldAmount, False)
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchRsCol) = StrAmount
            ' The tag records that this is the group's end total and which column holds its
            ' amount.
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & "#TOTAL$" & "END" & "|#TOTALCOLUMN$" & SchRsCol & "|"
            ' Selecting the whole row lets CellForeColor colour every cell of the total row with
            ' the OLE system colour &H80000008.
            MsfgSch.Row = MsfgSch.Rows - 1
            MsfgSch.RowSel = MsfgSch.Rows - 1
            MsfgSch.Col = 0
            MsfgSch.ColSel = MsfgSch.Cols - 1
            MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        ElseIf RowInGrpCount = 1 Then
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & "#TOTAL$" & "GRP" & "|#TOTALCOLUMN$" & SchRsCol & "|"
        End If
        ' The header's own narration is shown here only for the group-end option, after any total
        ' row and with no indent.
        TbNameStr = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.TextMatrix(TB_Row, 21)))
        TbShowOption = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.TextMatrix(TB_Row, 21)))
        If VB.UCase(Trim(TbShowOption)) = NarrationOptionGrpEnd And Trim(TbNameStr) <> "" Then
            GetNarrationStringArr(Trim(TbNameStr), StrArr, TbShowOption)
            For v = 0 To UBound(StrArr)
                MsfgSch.AddItem("")
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = ""
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & StrArr(v)
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTypeCol) = typestr
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol) = Trim(MSFgTrialBalAdj.TextMatrix(TB_Row, 11)) & "*N"
                MsfgSch.Row = MsfgSch.Rows - 1
                MsfgSch.Col = SchDespCol
                MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                MsfgSch.CellFontSize = 8
            Next
        End If
        Exit Function
' Errors are logged rather than raised. The caller receives 0 if the error came before the return
' value was set, otherwise the row index already assigned.
ERR_TV: msglog(Err.Description & Space(10) & "SchSingleLevel1", False, True)
    End Function

End Class
