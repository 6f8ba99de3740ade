' Helpers on the form that work on its flex grids and on an Excel worksheet through late-bound
' calls. One routine inserts a sibling ledger row above the current grid row. Another builds a
' short type code from option-grid settings. Others place page breaks and borders around the block
' under an exported grid, drop rows dated outside a financial year, collect sheet rows whose cells
' contain a search text, and count numbered schedule rows. No routine carries state to another
' except through the form's grids. Each routine logs any error with its own name through msglog
' and then leaves.
Option Strict Off
Option Explicit On

Imports ADODB
Imports ADODB.DataTypeEnum
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports TelvaNix.ModFilter
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

    Private Sub mnuInsertLedgerAbove_Click()
        On Error GoTo ErrHandler
        Dim typestr, TmpCD, newindex As String
        Dim rowApplcbl As Integer
        Dim iIndexCol As Integer
        Dim findentrow As Integer
        Dim strind As String
        TmpCD = ""
        ' The ledger code is read only when column 18 holds "N". Otherwise TmpCD stays empty and
        ' the Else branch shows message 353.
        If AskMessageBeforeEdit(Me.MSFgTrialBal.Row, Me.MSFgTrialBal.Col, "") = False Then Exit Sub
        If (Me.MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18)) = "N" Then 'For inserted rows insert row in TB
            findentrow = Me.MSFgTrialBal.Row
            TmpCD = Me.MSFgTrialBal.TextMatrix(findentrow, 11)
        End If
        If InStr(1, TmpCD, ".") > 0 Then
            ' Keeps the code up to and including its last dot and adds a wildcard, so "1.2.3"
            ' becomes "1.2.*" before GetNewIndex is asked for a free code at that level.
            TmpCD = Mid(TmpCD, 1, InStrRev(TmpCD, ".")) & "*"
            TmpCD = GetNewIndex(Me.MSFgTrialBal, TmpCD, 11, findentrow, -1)
            typestr = CheckMovePossible(Me.MSFgTrialBal, TmpCD, "", False, findentrow)
            If Trim(TmpCD) = "" Or Trim(typestr) = "" Then
                Call modTB.MsgWelrezo("353", "Ledger", "Ledger", "")
                Exit Sub
            End If
            ' Indent is three spaces per dot in the new code: a code with two dots gives six
            ' spaces. iIndexCol is then reused to save the current column.
            iIndexCol = Len(TmpCD) - Len(Replace(TmpCD, ".", ""))
            strind = Space(3 * iIndexCol)
            iIndexCol = Me.MSFgTrialBal.Col
            Call InsertRowAndFillDetailsInTB(Me.MSFgTrialBal, findentrow, strind, typestr, TmpCD, True, False)
            ' Moves one column right and back, then restores row and focus, so the cursor ends on
            ' the original cell of the inserted position.
            Me.MSFgTrialBal.Col = iIndexCol + 1
            Me.MSFgTrialBal.Col = iIndexCol
            Me.MSFgTrialBal.Row = findentrow
            Me.MSFgTrialBal.Focus()
        Else
            Call modTB.MsgWelrezo("353", "Ledger", "Ledger", "")
            Exit Sub
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnuInsertLedgerAbove_Click", False, True)
    End Sub

    Private Function CreateApplicableStr_BSPL(ByVal BasicTypeStr As String, ByRef is_sch As Boolean) As String
        On Error GoTo ErrHandler
        Dim varsch_BS_PL_lvl, varPl_prfx, varPl_sch, varSchStyle, varSchLvl, varPrevYrPrint As Object

        CreateApplicableStr_BSPL = ""

        ' Only the first letter of the incoming type is kept. Option letters are appended after it
        ' in a fixed order, so a caller must read them in that order.
        BasicTypeStr = Mid(BasicTypeStr, 1, 1)

        If is_sch Then
            BasicTypeStr = "S" & BasicTypeStr

            varSchLvl = GetOptionsGridValue(OptGrdSchLevel)

            If UCase(Trim(varSchLvl)) = "YES" Then      'itemindent column is present
                BasicTypeStr = BasicTypeStr & "I"
            End If

            'for previous year print
            varPrevYrPrint = GetOptionsGridValue(OptGrdPrevYrPrint)
            If UCase(varPrevYrPrint) = "YES" Then   'for previous year figures
                If IsTBvertical() = True Then   'If show year below
                    BasicTypeStr = BasicTypeStr & "V"
                End If
            End If

            varPrevYrPrint = GetOptionsGridValue(OptGrdPrevYrPrint)
            If UCase(varPrevYrPrint) = "YES" Then   'for previous year figures
                BasicTypeStr = BasicTypeStr & "O"
            End If

            'previous year figures in separate columns
            Dim varSchStyle_ln As String
            varSchStyle_ln = GetOptionsGridValue(OptGrdSchStyle)
            If UCase(varSchStyle_ln) = "SEPARATE COLUMNS" Then
                BasicTypeStr = BasicTypeStr & "C"
            End If

        Else
            ' And binds tighter than Or here, so this reads as (P and the P&L level option) or (B
            ' and the balance sheet level option).
            If UCase(Mid(Trim(BasicTypeStr), 1, 1)) = "P" And UCase(GetOptionsGridValue(OptGrdSchPLLevel)) = "YES" Or UCase(Mid(Trim(BasicTypeStr), 1, 1)) = "B" And UCase(GetOptionsGridValue(OptGrdSchBSLevel)) = "YES" Then   'itemindent column is present
                BasicTypeStr = BasicTypeStr & "I"
            End If

            If IsTBvertical() = True Then   'If show year below
                BasicTypeStr = BasicTypeStr & "V"
            End If

            varPrevYrPrint = GetOptionsGridValue(OptGrdPrevYrPrint)
            If (UCase(varPrevYrPrint)) = "YES" Then   'for previous year figures
                BasicTypeStr = BasicTypeStr & "O"
            End If

            ' The first character is still the original letter, because earlier steps only
            ' appended. With every option on, "P" ends as "PIVOT".
            If UCase(Mid(Trim(BasicTypeStr), 1, 1)) = "P" And UCase(GetOptionsGridValue(OptGrdPrefixPL)) = "YES" Then
                BasicTypeStr = BasicTypeStr & "T"
            End If

        End If

        CreateApplicableStr_BSPL = BasicTypeStr
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "CreateApplicableStr_BSPL", False, True)
        Exit Function

    End Function

    Public Function SetPageBreakForSignDet(ByRef xlSH As Object, ByVal xlGrdEndRw As Integer, ByRef TOTCOLS As Integer) As Boolean
        On Error GoTo errhandler
        Dim k As Integer
        Dim TotRows As Integer
        Dim i, j As Integer
        Dim totpgbrklncs As Integer
        Dim temprw As Object
        Dim xlpgbrk As Object

        TotRows = get_TextUsedRangeRowCol(xlSH, False, False, True, False)

        Call xlSH.Activate()

        xlSH.Cells(65536, 1).Select()

        ' When the used range runs more than 11 rows past the grid end, rows from grid end−1 to
        ' grid end+11 are scanned. If any of them reports either page-break value, a break is
        ' forced two rows above the grid end. Example: with the grid ending at row 50, rows 49–61
        ' are scanned and the break goes at row 48.
        If TotRows > xlGrdEndRw + 11 Then
            TotRows = xlGrdEndRw + 11
            For j = xlGrdEndRw - 1 To TotRows
                If xlSH.rows(j).PageBreak = -4105 Or xlSH.rows(j).PageBreak = -4135 Then
                    temprw = xlSH.Range("A" & CStr(xlGrdEndRw - 2))
                    xlSH.HPageBreaks.add(temprw)
                    totpgbrklncs = xlGrdEndRw - 2
                    Exit For
                End If
            Next
        Else
            ' Otherwise a break is added at grid end−2 only when the last existing break falls
            ' after that row and within the used rows.
            totpgbrklncs = xlSH.HPageBreaks.count
            If totpgbrklncs > 0 Then
                If xlSH.HPageBreaks(totpgbrklncs).Location.row > xlGrdEndRw - 2 And xlSH.HPageBreaks(totpgbrklncs).Location.row <= TotRows Then
                    temprw = xlSH.Range("A" & CStr(xlGrdEndRw - 2))
                    xlSH.HPageBreaks.add(temprw)
                End If
            End If
        End If
        ' Every break above the grid end gets a border style on the row before it and on the break
        ' row itself, spanning columns A to TOTCOLS.
        For Each xlpgbrk In xlSH.HPageBreaks
            i = xlpgbrk.Location.row
            If i < xlGrdEndRw Then
                Dim xlBorder1, xlBorder2 As Object
                xlBorder1 = xlSH.Range("A" & i - 1 & ":" & excelcol(TOTCOLS) & i - 1)
                xlBorder1.Borders(9).lineStyle = 1
                xlBorder1.Borders(9).weight = 2
                xlBorder1.Borders(9).ColorIndex = 48
                xlBorder1 = Nothing

                xlBorder2 = xlSH.Range("A" & i & ":" & excelcol(TOTCOLS) & i)
                xlBorder2.Borders(8).lineStyle = 1
                xlBorder2.Borders(8).weight = 2
                xlBorder2 = Nothing
            End If
        Next
        xlSH.Cells(1, 1).Select()
        Exit Function
errhandler:
        Call msglog(Err.Description & Space(10) & "SetPageBreakForSignDet", False, True)
        Exit Function
    End Function

    Private Sub deletePrevYearPLentries(ByVal PandL_start As Integer, ByVal PandL_end As Integer)
        On Error GoTo ErrHandler
        Dim noofrws As Integer
        Dim todelrws() As Integer
        Dim rowno As Integer
        Dim prevvchdt As String = ""
        Dim vchdate As String
        ' Rows with a blank voucher date take the last non-blank date above them, so continuation
        ' rows are kept or removed with their voucher.
        For rowno = PandL_start + 1 To PandL_end
            vchdate = msfgmainsdf.TextMatrix(rowno, getcolnum("<DSPVCHDATE>", msfgmainsdf, PandL_start, "True", False))
            'vch date of first entry of prev yr
            If Trim(vchdate) = "" Then
                vchdate = prevvchdt
            Else
                prevvchdt = vchdate
            End If

            ''check if the vouchers are from previous financial year
            'for prev year entry; don't delete
            If DateDiff(DateInterval.Day, CDate(datevalidity("01-04-" & Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1, 0, 0)), CDate(datevalidity(vchdate, 0, 0))) < 0 Or
            DateDiff(DateInterval.Day, CDate(datevalidity("31-03-" & Val(Mid(frmmain.txtname(2).Text, 1, 4)), 0, 0)), CDate(datevalidity(vchdate, 0, 0))) > 0 Then
                ReDim Preserve todelrws(noofrws)
                todelrws(UBound(todelrws)) = rowno
                noofrws = noofrws + 1
            End If
        Next rowno
        'now delete the rows with prev year vouchers in clone msfgmainsdf
        If noofrws > 0 Then
            ' Row numbers are queued in ascending order and removed from last to first, so earlier
            ' removals do not shift rows still waiting.
            For rowno = UBound(todelrws) To LBound(todelrws) Step -1
                msfgmainsdf.RemoveItem(todelrws(rowno))
            Next rowno
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "deletePrevYearPLentries", False, True)
        Exit Sub
    End Sub

    Private Function SearchInArgGetRow(ByRef g1 As AxwingridCAERPV1.Axwingrid, ByRef ArgCol As Integer, ByRef SearchStr As String, ByRef xlrow As Integer, ByRef typestr As String) As Integer()
        On Error GoTo ErrHandler
        Dim r As Integer
        Dim temp() As Integer
        ReDim Preserve temp(0)
        Dim bAutoCreateSchFound As Boolean
        ' Only visible rows (height above zero) are walked. For types starting with "S",
        ' ChkSchSkip receives the second letter and the previous skip state to decide whether the
        ' row is left out.
        For r = 0 To g1.Rows - 1
            If g1.RowHeight(r) > 0 Then
                g1.Row = r
                If Mid(typestr, 1, 1) = "S" Then
                    bAutoCreateSchFound = ChkSchSkip(g1, r, Mid(typestr, 2, 1), bAutoCreateSchFound, False)
                End If
                If Not bAutoCreateSchFound Then
                    ' xlrow is passed ByRef and advances once for each row that is not skipped, so
                    ' the caller ends up with the last output row. A match records the next row,
                    ' xlrow+1.
                    If InStr(1, g1.TextMatrix(r, ArgCol), SearchStr) > 0 Then
                        temp(UBound(temp)) = xlrow + 1
                        ReDim Preserve temp(UBound(temp) + 1)
                    End If
                    xlrow = xlrow + 1
                End If
            End If
        Next r
        ' The array always ends with one extra zero slot, because the array grows after each
        ' match. If an error occurs, Nothing is returned instead.
        Return VB6.CopyArray(temp)
ErrHandler:
        Call msglog(Err.Description & Space(10) & "SearchInArgGetRow", False, True)
        Exit Function
    End Function

    Public Function GetSchCount(ByRef typestr As String) As Integer
        On Error GoTo ErrHandler
        Dim k As Integer
        GetSchCount = 0
        For k = 0 To MsfgSch.Rows - 1
            If UCase(Trim(MsfgSch.TextMatrix(k, SchTypeCol))) = UCase(Trim(typestr)) Then
                ' Rows whose number is blank, "SCH.", "*" or "NOTE" (compared in upper case) are
                ' not counted. The type match also ignores case and surrounding spaces.
                If UCase(Trim(MsfgSch.TextMatrix(k, SchNumCol))) <> "" And UCase(Trim(MsfgSch.TextMatrix(k, SchNumCol))) <> "SCH." And UCase(Trim(MsfgSch.TextMatrix(k, SchNumCol))) <> "*" And UCase(Trim(MsfgSch.TextMatrix(k, SchNumCol))) <> "NOTE" Then
                    GetSchCount = GetSchCount + 1
                End If
            End If
        Next k
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "GetSchCount", False, True)
        Exit Function
    End Function

End Class
