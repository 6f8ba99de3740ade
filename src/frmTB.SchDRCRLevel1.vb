' Builds the level-one rows of a schedule grid from a trial-balance grid. Starting below a given
' trial-balance row, it copies each direct child row into MsfgSch: the description, the debit and
' credit amounts for the current and previous period, and any narration lines. Child rows are
' found by counting dots in the index text of column 11. The scan ends at the first row that is
' not deeper than the starting row, or whose index value is 8. After the scan a carried-balance
' row may be appended, depending on SchTotal, followed by group-end narration for the starting
' row. The trial-balance grid is also changed: negated rows have their debit and credit cells
' swapped, and current amounts are reformatted in place.
Option Strict Off
Option Explicit On
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Variable Declaration"


#End Region

    ''' <summary>
    ''' Returns the index of the last trial-balance row taken by the scan. StrAmount and
    ''' StrOldAmount are ByRef and are overwritten with their GetNegetiveAmt form when a
    ''' carried-balance row is written. typeCol picks the side for the carried balance and is
    ''' compared against CR and DR; typestr is stamped into the type column of every row added.
    ''' </summary>
    Private Function SchDRCRLevel1(ByRef TB_Row As Integer, ByRef typestr As String, ByRef typeCol As String, ByRef StrAmount As String, ByRef StrOldAmount As String) As Integer
        ' Any runtime error jumps to GenErr, which logs it. The function then returns whatever had
        ' been assigned to it, which is 0 if the error came before the scan ended.
        On Error GoTo GenErr

        Dim strtext As String
        Dim strDesc As String
        Dim strTBPattern As String

        Dim narr() As String

        Dim lengthTemp As Integer
        Dim level1length As Integer
        Dim level1lengthtemp As Integer
        Dim level1Temp As Integer
        Dim nextTemp As Integer
        Dim j As Integer
        Dim iIterTempValue As Integer
        Dim numberOfRows As Integer
        Dim nextRowIdx As Integer
        Dim oldposAmt As String
        Dim NegChangeTB As Boolean
        Dim lngNarrCnt As Integer
        Dim NarrOpt As String
        Dim NarrText As String
        ' Row count before any rows are added, which is also the index of the first row this call
        ' adds; it is passed to SchTotal below.
        numberOfRows = (MsfgSch.Rows)

        NegChangeTB = False

        Dim tbAmt As String

        'reset rem step as per TB
        strTBPattern = Replace(MSFgTrialBalAdj.TextMatrix(TB_Row, 6), "+", "", 1, 1)
        ' Only a leading minus is stripped, after the first plus anywhere in the text is removed.
        ' The spaces around the pattern are what give its indent.
        If InStr(1, Trim(strTBPattern), "-") = 1 Then
            strTBPattern = Replace(strTBPattern, "-", "", 1, 1)
        End If
        level1Temp = Len(strTBPattern) - Len(Trim(strTBPattern))
        level1Temp = level1Temp - 8
        nextTemp = 0

        'Try to initialise the last added value with values of next below line (as we move down, its gradually increases stepwise)

        strtext = Trim(MSFgTrialBalAdj.TextMatrix(TB_Row, 11))
        lengthTemp = Len(strtext)
        level1lengthtemp = Len(Replace(strtext, ".", ""))
        ' The level is the number of dots in the index text. For example, "2.3" has length 3 and
        ' length 2 without dots, so it is level 1.
        level1length = lengthTemp - level1lengthtemp
        iIterTempValue = TB_Row + 1
        ' If the loop runs off the end, iIterTempValue finishes at Rows, so the value returned
        ' below is the last grid row.
        For iIterTempValue = iIterTempValue To MSFgTrialBalAdj.Rows - 1
            ' A row whose index evaluates to 8 ends the group even if it is deeper.
            If Val(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 11)) = 8 Then
                Exit For
            End If

            'Calculate level of current row
            strtext = Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 11))
            lengthTemp = Len(strtext)
            level1lengthtemp = Len(Replace(strtext, ".", ""))
            nextRowIdx = lengthTemp - level1lengthtemp

            ' A row at the same or a shallower level than the starting row ends the group; deeper
            ' rows keep the scan going.
            If nextRowIdx > level1length Then

                If (nextRowIdx = level1length + 1) Then
                    ' A child with all four amount cells blank (current 8 and 9, previous 1 and 2)
                    ' produces no schedule row.
                    If Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 8)) <> "" Or Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 9)) <> "" Or Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 1)) <> "" Or Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 2)) <> "" Then
                        nextTemp = nextTemp + 1
                        MsfgSch.AddItem("")
                        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTypeCol) = typestr
                        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol) = MSFgTrialBalAdj.TextMatrix(iIterTempValue, 11)

                        Call CallCheckAndAddArgumentsToBS(MSFgTrialBalAdj, MsfgSch, iIterTempValue, 21, MsfgSch.Rows - 1, SchOrgNumCol)

                        'set rem step as per TB
                        strTBPattern = Replace(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 6), "+", "", 1, 1)
                        If InStr(1, Trim(strTBPattern), "-") = 1 Then
                            strTBPattern = Replace(strTBPattern, "-", "", 1, 1)
                        End If
                        ' The indent is the count of spaces around the pattern minus 8, and a
                        ' result of 0 is raised to 1. The loop then appends one more space than
                        ' that value. So 10 spaces give 2 and then 3 spaces, 8 spaces give 2
                        ' spaces, and fewer than 8 give no indent.
                        lengthTemp = Len(strTBPattern) - Len(Trim(strTBPattern))
                        lengthTemp = lengthTemp - 8
                        If lengthTemp = 0 Then lengthTemp = 1
                        While lengthTemp >= 0
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & " "
                            lengthTemp = lengthTemp - 1
                        End While

                        ' NEGATE swaps debit and credit in the trial-balance grid itself, for both
                        ' periods, so every later read of this row sees the swapped values.
                        If getArgColVal("NEGATE", MSFgTrialBalAdj.TextMatrix(iIterTempValue, 21)) = "YES" Then
                            strDesc = MSFgTrialBalAdj.TextMatrix(iIterTempValue, 9)
                            MSFgTrialBalAdj.TextMatrix(iIterTempValue, 9) = MSFgTrialBalAdj.TextMatrix(iIterTempValue, 8)
                            MSFgTrialBalAdj.TextMatrix(iIterTempValue, 8) = strDesc

                            strDesc = MSFgTrialBalAdj.TextMatrix(iIterTempValue, 2)
                            MSFgTrialBalAdj.TextMatrix(iIterTempValue, 2) = MSFgTrialBalAdj.TextMatrix(iIterTempValue, 1)
                            MSFgTrialBalAdj.TextMatrix(iIterTempValue, 1) = strDesc
                        End If

                        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & Trim(strTBPattern)
                        If MSFgTrialBalAdj.TextMatrix(iIterTempValue, 8) <> "" Then
                            ' The formatted amount is written back to the trial-balance cell,
                            ' using the row's argument string from column 21.
                            MSFgTrialBalAdj.TextMatrix(iIterTempValue, 8) = CheckForDecimal(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 8), False, MSFgTrialBalAdj.TextMatrix(iIterTempValue, 21))
                        End If
                        If MSFgTrialBalAdj.TextMatrix(iIterTempValue, 9) <> "" Then
                            MSFgTrialBalAdj.TextMatrix(iIterTempValue, 9) = CheckForDecimal(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 9), False, MSFgTrialBalAdj.TextMatrix(iIterTempValue, 21))
                        End If

                        ' Column 18 chooses the form. Y nets debit against credit into a single
                        ' side, and N copies both sides as they are; any other value writes no
                        ' amounts.
                        If UCase(Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 18))) = "Y" Then
                            strDesc = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 8)), True))
                            oldposAmt = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 9)), True))
                            tbAmt = Val(strDesc) - Val(oldposAmt)
                            ' For example, debit 500 and credit 700 give -200, which is shown as
                            ' 200 in the credit column; debit 700 and credit 500 give 200 in the
                            ' debit column.
                            If Val(tbAmt) < 0 Then
                                tbAmt = Math.Abs(Val(tbAmt))
                                tbAmt = CheckForDecimal(tbAmt, False, "")
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol) = tbAmt
                            Else
                                tbAmt = CheckForDecimal(tbAmt, False, "")
                                ' A non-negative net with a blank debit cell shows the value from
                                ' SchEmptyAmountMakeZero instead of the computed amount.
                                If Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 8)) <> "" Then
                                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = tbAmt
                                Else
                                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 21), 8)
                                End If
                            End If
                            ' Previous-period amounts use the same netting but are written without
                            ' CheckForDecimal formatting.
                            strDesc = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 1)), True))
                            oldposAmt = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 2)), True))
                            tbAmt = Val(strDesc) - Val(oldposAmt)
                            If Val(tbAmt) < 0 Then
                                tbAmt = Math.Abs(Val(tbAmt))
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchCrCol) = tbAmt
                            Else
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol) = tbAmt
                            End If


                        ElseIf UCase(Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 18))) = "N" Then
                            ' A blank cell gets its value from SchEmptyAmountMakeZero, which is
                            ' passed the row's arguments and the source column number.
                            If Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 8)) <> "" Then
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 8))
                            Else
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 21), 8)
                            End If
                            If Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 9)) <> "" Then
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol) = Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 9))
                            Else
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 21), 9)
                            End If
                            If Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 1)) <> "" Then
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol) = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 1)), True))
                            Else
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchDrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 21), 1)
                            End If
                            If Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 2)) <> "" Then
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchCrCol) = Val(GetNegetiveAmt(Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 2)), True))
                            Else
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, PrevSchCrCol) = SchEmptyAmountMakeZero(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 21), 2)
                            End If
                        End If

                        ' Narration comes from the NARRTEXT and NARROPT arguments in column 21,
                        ' and both must be non-blank for any narration to be added.
                        NarrText = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 21)))
                        NarrOpt = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 21)))
                        'out of 2 add. desc, 1 comes from tb desc & one (NarrText) from taskpane metatag
                        If Trim(NarrText) <> "" And Trim(NarrOpt) <> "" Then
                            ' The narration arguments are appended as #KEY$value| tokens to the
                            ' row's SchOrgNumCol text.
                            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchOrgNumCol) & _
                                                                                    "#NARRTEXT$" & Trim(NarrText) & "|" & _
                                                                                    "#NARROPT$" & Trim(NarrOpt) & "|"
                            GetNarrationStringArr(Trim(NarrText), narr, NarrOpt)
                            ' For the group-end and below-name options, each narration piece
                            ' becomes its own row. The along-with-description option appends only
                            ' the first piece to this row's description.
                            If UCase(Trim(NarrOpt)) = NarrationOptionGrpEnd Or UCase(Trim(NarrOpt)) = NarrationOptionBelowName Then
                                For lngNarrCnt = 0 To UBound(narr)
                                    MsfgSch.AddItem("")
                                    ' Rows-2-lngNarrCnt always points back at the ledger row,
                                    ' since one row is added on each pass. So each narration row
                                    ' copies that row's leading spaces as its indent, with a
                                    ' minimum of 1.
                                    lengthTemp = Len(MsfgSch.TextMatrix(MsfgSch.Rows - 2 - lngNarrCnt, SchDespCol)) - Len(Trim(MsfgSch.TextMatrix(MsfgSch.Rows - 2 - lngNarrCnt, SchDespCol)))
                                    If lengthTemp = 0 Then lengthTemp = 1
                                    While lengthTemp > 0
                                        MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & " "
                                        lengthTemp = lengthTemp - 1
                                    End While
                                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & narr(lngNarrCnt)
                                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTypeCol) = typestr
                                    ' The *N suffix on the index marks the row as narration for
                                    ' that trial-balance entry.
                                    MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol) = Trim(MSFgTrialBalAdj.TextMatrix(iIterTempValue, 11)) & "*N"
                                    MsfgSch.Row = MsfgSch.Rows - 1
                                    MsfgSch.Col = SchDespCol
                                    MsfgSch.CellFontSize = 8
                                Next lngNarrCnt
                            ElseIf UCase(Trim(NarrOpt)) = NarrationOptionAlongWithDesc Then
                                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & narr(0)
                            End If

                        End If

                    End If
                End If

            Else
                Exit For
            End If
        Next
        ' This is the row before the one that stopped the scan, which is the last row belonging to
        ' this group.
        SchDRCRLevel1 = iIterTempValue - 1

        ' A carried-balance row is added only when SchTotal returns True and the last schedule row
        ' holds both a positive debit and a positive credit.
        If SchTotal(numberOfRows, SchDrCol, SchCrCol, PrevSchDrCol, PrevSchCrCol, typestr) And Val(MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDrCol)) > 0 And Val(MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchCrCol)) > 0 Then
            MsfgSch.AddItem("")
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = " Balance Carried to " & typestr
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTypeCol) = typestr

            ' Because these parameters are ByRef, the caller also sees the converted values.
            StrAmount = GetNegetiveAmt(StrAmount, True)
            StrOldAmount = GetNegetiveAmt(StrOldAmount, True)

            ' NEGATE on the starting row flips the sign of both balances before the side is
            ' chosen.
            If getArgColVal("NEGATE", MSFgTrialBalAdj.TextMatrix(TB_Row, 21)) = "YES" Then
                strtext = -1 * Val(StrAmount)
                strDesc = -1 * Val(StrOldAmount)
            Else
                strtext = Val(StrAmount)
                strDesc = Val(StrOldAmount)
            End If

            ' For a CR group a positive balance goes to the credit column, and zero or negative
            ' goes to debit. DR is the mirror: for example, DR with -300 writes 300 to the credit
            ' column.
            If UCase(typeCol) = "CR" Then
                If CDbl(strtext) > 0 Then
                    j = SchCrCol
                Else
                    j = SchDrCol
                End If
            ElseIf UCase(typeCol) = "DR" Then
                If CDbl(strtext) > 0 Then
                    j = SchDrCol
                Else
                    j = SchCrCol
                End If
            End If
            strtext = Math.Abs(CDbl(strtext))
            strtext = CheckForDecimal(strtext, False, "")
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, j) = strtext


            If UCase(typeCol) = "CR" Then
                If CDbl(strDesc) > 0 Then
                    j = PrevSchCrCol
                Else
                    j = PrevSchDrCol
                End If
            ElseIf UCase(typeCol) = "DR" Then
                If CDbl(strDesc) > 0 Then
                    j = PrevSchDrCol
                Else
                    j = PrevSchCrCol
                End If
            End If
            ' The previous-period balance is placed by the same rule but is written as an
            ' unformatted absolute value.
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, j) = Math.Abs(CDbl(strDesc))

            ' Selecting the whole new row makes the colour assignment below apply to every cell in
            ' it.
            MsfgSch.Row = MsfgSch.Rows - 1
            MsfgSch.RowSel = MsfgSch.Rows - 1
            MsfgSch.Col = 0
            MsfgSch.ColSel = MsfgSch.Cols - 1
            MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If

        NarrText = getArgColVal("NARRTEXT", Trim(MSFgTrialBalAdj.TextMatrix(TB_Row, 21)))
        NarrOpt = getArgColVal("NARROPT", Trim(MSFgTrialBalAdj.TextMatrix(TB_Row, 21)))
        ' Group-end narration for the starting row itself goes after everything else, with no
        ' indent and one row for each piece.
        If UCase(Trim(NarrOpt)) = NarrationOptionGrpEnd And Not Trim(NarrText) = "" Then
            GetNarrationStringArr(Trim(NarrText), narr, Val(NarrOpt))
            For lngNarrCnt = 0 To UBound(narr)
                MsfgSch.AddItem("")
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = ""
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) = MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchDespCol) & narr(lngNarrCnt)
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTypeCol) = typestr
                MsfgSch.TextMatrix(MsfgSch.Rows - 1, SchTBIndexCol) = Trim(MSFgTrialBalAdj.TextMatrix(TB_Row, 11)) & "*N"
                MsfgSch.Row = MsfgSch.Rows - 1
                MsfgSch.Col = SchDespCol
                MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                MsfgSch.CellFontSize = 8
            Next lngNarrCnt
        End If
        Exit Function

GenErr:
        ' Logs the error text followed by the function name, so the log shows where the error came
        ' from.
        msglog(Err.Description & Space(10) & "SchDRCRLevel1", False, True)
    End Function

End Class
