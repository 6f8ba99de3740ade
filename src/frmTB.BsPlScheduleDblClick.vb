' Handles double-clicks on the balance-sheet grid (MsfgBS), the profit-and-loss grid (MsfgPL) and
' the schedule grid (MsfgSch). In the BS and PL handlers, a click on a fixed row near the header
' asks for confirmation before calling mnuSignDet_Click_event. A click on a merged row overlays
' txtBSPL on the merged span for editing. Amount and schedule cells pass a schedule number to
' pop_schgrid, and description cells with a trial-balance match open narration. pop_schgrid hides
' every schedule row and then shows only the rows that match, keeping ExitRowColChange True while
' it works and restoring the saved value on every exit.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row tests come before column tests. The signature-like row and merged rows are handled first
    ''' and exit, so the column branches below only see ordinary rows.
    ''' </summary>
    Private Sub MsfgBS_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgBS.DblClick
		On Error GoTo ErrHandler
		Dim sArg As Integer
        Dim iOrgIndex, CurCol, i As Integer
        Dim tCol As Object
        Dim nwidth As Double
        Dim StrOrgColNum As Object
        nwidth = 0
        CurRowBs = MsfgBS.Row
        i = -1
        ' The header offset depends on layout. For example, with the header at row 10, the
        ' vertical layout gives i = 7 and row 9 does nothing; otherwise i = 8. The year test
        ' compares strings, not numbers.
        If IsTBvertical() And ay_First_part >= "2022" And UCase(select_status) = "DOMESTIC COMPANY" Then
            i = getrownum("header", 0, MsfgBS, 1) - 3
            If CurRowBs = i + 2 Then Exit Sub
        Else
            i = getrownum("header", 0, MsfgBS, 1) - 2
        End If


        ' The handler exits whatever the user answers to message 368.
        If CurRowBs = i Then
            If MsgWelrezo("368", "", "", "") = MsgBoxResult.Yes Then
                mnuSignDet_Click_event()
            End If
            Exit Sub
        End If

		
        ' The merged row is always measured from column 4, whatever cell was clicked. CurColBs is
        ' overwritten with 4.
        If MsfgBS.get_MergeRow(CurRowBs) Then
			CurColBs = 4
            StrOrgColNum = -1
            iOrgIndex = -1
			' Scans right while cells repeat column 4's text and adds their widths, stopping at
			' the first different cell.
			For tCol = CurColBs + 1 To MsfgBS.Cols - 1
                If MsfgBS.get_TextMatrix(CurRowBs, tCol) = MsfgBS.get_TextMatrix(CurRowBs, CurColBs) Then
                    iOrgIndex = tCol
                    nwidth = nwidth + MsfgBS.get_ColWidth(tCol)
                Else
                    Exit For
                End If
            Next 
            ' Scans left the same way, so StrOrgColNum ends at the leftmost column of the run of
            ' equal text.
            For tCol = CurColBs - 1 To 0 Step -1
                If MsfgBS.get_TextMatrix(CurRowBs, tCol) = MsfgBS.get_TextMatrix(CurRowBs, CurColBs) Then
                    StrOrgColNum = tCol
                    nwidth = nwidth + MsfgBS.get_ColWidth(tCol)
                Else
                    Exit For
                End If
            Next 
            ' If no neighbour matched, the span is column 4 alone.
            If StrOrgColNum = -1 Then
                StrOrgColNum = CurColBs
            End If
            If iOrgIndex = -1 Then iOrgIndex = CurColBs
            txtBSPL.Text = ""
            ' The grid reports cell positions and sizes in twips and the control uses pixels, so
            ' values are converted both ways. The 35, 40 and 20 twip offsets inset the box inside
            ' the cell borders.
            txtBSPL.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MsfgBS.Top) + MsfgBS.CellTop + 35)
            txtBSPL.Height = VB6.TwipsToPixelsY(MsfgBS.get_RowHeight(MsfgBS.Row) - 40)
            ' The left edge is the start column multiplied by column 4's width. For example, start
            ' column 2 with a width of 1000 twips gives the grid left plus 2000 plus 20.
            txtBSPL.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(MsfgBS.Left) + StrOrgColNum * MsfgBS.get_ColWidth(CurColBs)) + 20)
            ' The width is the summed widths of the matched neighbours plus column 4's own width.
            txtBSPL.Width = VB6.TwipsToPixelsX(nwidth + MsfgBS.get_ColWidth(CurColBs) - 20)
            txtBSPL.Text = MsfgBS.get_TextMatrix(CurRowBs, CurColBs)
            ' Selecting the whole text lets typing replace the merged caption at once.
            txtBSPL.SelectionLength = Len(txtBSPL.Text)
            txtBSPL.Visible = True
            txtBSPL.Focus()
            Exit Sub
        End If

        ' The schedule frame is hidden here; pop_schgrid makes it visible again only when it shows
        ' a schedule.
        frasch.Visible = False
        ' An amount cell opens a schedule only when the schedule column of the same half holds
        ' text. The number sent to pop_schgrid comes from the matching original-schedule column,
        ' not from the visible schedule column.
        If (MsfgBS.Col = BSAmtCol1 And Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, BSSchCol1)) <> "") Or (MsfgBS.Col = BSAmtCol2 And Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, BSSchCol2)) <> "") Then
            ' An empty amount cell ignores the double-click.
            If Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, MsfgBS.Col)) = "" Then Exit Sub
            If MsfgBS.Col = BSAmtCol1 Then
                tCol = BSOrgSchCol1
            Else
                tCol = BSOrgSchCol2
            End If
            pop_schgrid("B/S", Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, CInt(tCol))))
        Else

            ' When amount column 1 has zero width, the main amount columns take over the
            ' drill-down role of the hidden amount columns.
            If MsfgBS.get_ColWidth(BSAmtCol1) = 0 And ((MsfgBS.Col = BSMainamtCol1 And Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, BSSchCol1)) <> "") Or (MsfgBS.Col = BSMainamtCol2 And Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, BSSchCol2)) <> "")) Then
                If Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, MsfgBS.Col)) = "" Then Exit Sub
                If MsfgBS.Col = BSMainamtCol1 Then
                    tCol = BSOrgSchCol1
                Else
                    tCol = BSOrgSchCol2
                End If
                pop_schgrid("B/S", Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, CInt(tCol))))
            Else
                ' Clicks outside both schedule columns, or on the header row itself, go to
                ' description handling. Any other schedule-column click opens the schedule.
                If (MsfgBS.Col <> BSSchCol1 And MsfgBS.Col <> BSSchCol2) Or (MsfgBS.Row = getrownum("Header", 0, MsfgBS, 1)) Then
                    ' MouseCol decides whether this is a description click, while Col picks which
                    ' half's index and argument columns to read. Only rows at least two below the
                    ' header qualify.
                    If (MsfgBS.MouseCol = BSDespCol1 Or MsfgBS.MouseCol = BSDespCol2) And MsfgBS.Row >= getrownum("header", 0, MsfgBS, 1) + 2 Then
                        If MsfgBS.Col = BSDespCol1 Then
                            CurCol = BSTBIndexCol1
                            sArg = BSArgCol1
                        ElseIf MsfgBS.Col = BSDespCol2 Then
                            CurCol = BSTBIndexCol2
                            sArg = BSArgCol2
                        End If
                        ' FindIndexInTB is given the trial-balance index and argument text.
                        ' Narration opens only when it returns something other than -1.
                        If Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, CurCol)) <> "" Then
                            i = FindIndexInTB(MSFgTrialBal, Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, CurCol)), Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, sArg)))
                            If i <> -1 Then
                                MnuNarrationBSPL_Click(True)
                            End If
                        End If
                    End If
                Else
                    If Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, MsfgBS.Col)) = "" Then Exit Sub
                    If MsfgBS.Col = BSSchCol1 Then
                        tCol = BSOrgSchCol1
                    Else
                        tCol = BSOrgSchCol2
                    End If
                    pop_schgrid("B/S", Trim(MsfgBS.get_TextMatrix(MsfgBS.Row, CInt(tCol))))
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        ' Errors are logged with the handler name and not raised again, so a failed double-click
        ' just leaves the grids as they were.
        msglog(Err.Description & Space(10) & "MsfgBS_DblClick", False, True)
    End Sub
	
	''' <summary>
	''' StrType is "B/S" or "P&amp;L" from the BS and PL handlers, or the row's type text from
	''' MsfgSch. StrOrgNum is matched against the SCHORGNUM value that getArgColVal extracts from
	''' each row.
	''' </summary>
	Private Sub pop_schgrid(ByRef StrType As String, ByRef StrOrgNum As String)
		On Error GoTo ErrHandler
		Dim i, j As Integer
		Dim SchType As String
		Dim SchNum As String
		Dim ichildFound As Boolean
        Dim old_ExitRowColChange As Boolean

        ' The caller's ExitRowColChange value is saved so that changing Row and heights here does
        ' not leave the flag altered.
        old_ExitRowColChange = ExitRowColChange

		ExitRowColChange = True
        ' A schedule grid with exactly two rows is treated as having nothing to show.
        If MsfgSch.Rows = 2 Then
            ExitRowColChange = old_ExitRowColChange
            Exit Sub
        End If

        MsfgSch.Visible = False
		' Row index -1 zeroes every row height, hiding the whole grid. The header row 0 is then
		' restored.
		MsfgSch.set_RowHeight(- 1, 0)
		MsfgSch.set_RowHeight(0, rowheight)
		For i = 1 To MsfgSch.Rows - 1
            If UCase(Trim(MsfgSch.get_TextMatrix(i, SchTypeCol))) = UCase(StrType) And getArgColVal(SCHORGNUM, Trim(MsfgSch.get_TextMatrix(i, SchOrgNumCol))) = StrOrgNum Then

                ' A schedule flagged YES for fixed assets opens the fixed-asset window instead.
                ' MsfgSch stays hidden in that case.
                If getArgColVal(sFxdAsstResName, Trim(MsfgSch.get_TextMatrix(i, SchOrgNumCol))) = "YES" Then
                    ShowFixedAssetSubWindow()
                    ExitRowColChange = old_ExitRowColChange
                    Exit Sub
                End If

                SchNum = Trim(MsfgSch.get_TextMatrix(i, SchNumCol))
                MsfgSch.set_RowHeight(i, rowheight)
                MsfgSch.Row = i
				' Shows the rows after the matched row up to the next row with a schedule number.
				' Rows whose original-number text contains SCHHEAD stay hidden.
				For j = i + 1 To MsfgSch.Rows - 1
                    If Trim(MsfgSch.get_TextMatrix(j, SchNumCol)) <> "" Then Exit For
                    If InStr(1, MsfgSch.get_TextMatrix(j, SchOrgNumCol), SCHHEAD) = 0 Then
                        MsfgSch.set_RowHeight(j, rowheight)
					End If
                Next 
                ' Setting i to j - 1 makes the outer loop resume at row j, the row that ended the
                ' block, so shown rows are not tested again.
                i = j - 1
            Else
                ' Shows only the first row whose type and SchDescr value both equal StrType,
                ' compared against StrType as given. In the vertical layout the row above it is
                ' shown too.
                If ichildFound = False And UCase(Trim(MsfgSch.get_TextMatrix(i, SchTypeCol))) = StrType AndAlso getArgColVal(SchDescr, Trim(MsfgSch.get_TextMatrix(i, SchOrgNumCol))) = StrType Then
                    MsfgSch.set_RowHeight(i, rowheight)
                    If (IsTBvertical() And ay_First_part >= "2022" And UCase(select_status) = "DOMESTIC COMPANY") Then
                        MsfgSch.set_RowHeight(i - 1, rowheight)
                    End If
                    ichildFound = True

                End If
            End If
        Next 
        ' Option-driven passes on the filtered grid: removing single-child inner amounts, and
        ' adjusting lines for the single-column style.
        If UCase(Trim(getOptionsGridValue(OptGrdSchLevel))) = "YES" Then RemoveSingleChildInnerAmount(MsfgSch)
        If UCase(Trim(getOptionsGridValue(OptGrdSchStyle))) = "SINGLE COLUMN" Then PutLessLines(MsfgSch, SchRsCol, SchOrgNumCol, SchTBIndexCol, True)
		
		If UCase(StrType) = "P&L" Then
			SchType = "P&&L "
		ElseIf UCase(StrType) = "B/S" Then 
			SchType = "BS "
		End If
       
        ' Scrolls back to the top and brings the frame forward before the saved flag is restored.
        MsfgSch.Visible = True
        frasch.Visible = True
		MsfgSch.Col = 0
		MsfgSch.TopRow = 0
        MsfgSch.Focus()
		frasch.BringToFront()
        ExitRowColChange = old_ExitRowColChange
		lblgtooltip.Visible = False

        Exit Sub
ErrHandler:
        ExitRowColChange = old_ExitRowColChange
        msglog(Err.Description & Space(10) & "pop_schgrid", False, True)
	End Sub
	
    ''' <summary>
    ''' Mirrors MsfgBS_DblClick on the P&amp;L grid, using the PL column constants and
    ''' CurRowPL/CurColPL, and passes "P&amp;L" to pop_schgrid.
    ''' </summary>
    Private Sub MsfgPL_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgPL.DblClick
        On Error GoTo ErrHandler
        Dim sArg As Integer
        Dim iOrgIndex, CurCol, i As Integer
        Dim tCol As Object
        Dim nwidth As Double
        Dim StrOrgColNum As Object
        nwidth = 0
        CurRowPL = MsfgPL.Row
        i = -1
        If IsTBvertical() And ay_First_part >= "2022" And UCase(select_status) = "DOMESTIC COMPANY" Then
            i = getrownum("header", 0, MsfgPL, 1) - 3
            If CurRowPL = i + 2 Then Exit Sub
        Else
            i = getrownum("header", 0, MsfgPL, 1) - 2
        End If


        If CurRowPL = i Then
            If MsgWelrezo("368", "", "", "") = MsgBoxResult.Yes Then
                mnuSignDet_Click_event()
            End If
            Exit Sub
        End If


        ' As in the BS handler, the merged span is measured from column 4 and txtBSPL is placed
        ' over it.
        If MsfgPL.get_MergeRow(CurRowPL) Then
            CurColPL = 4
            StrOrgColNum = -1
            iOrgIndex = -1
            For tCol = CurColPL + 1 To MsfgPL.Cols - 1
                If MsfgPL.get_TextMatrix(CurRowPL, tCol) = MsfgPL.get_TextMatrix(CurRowPL, CurColPL) Then
                    iOrgIndex = tCol
                    nwidth = nwidth + MsfgPL.get_ColWidth(tCol)
                Else
                    Exit For
                End If
            Next
            For tCol = CurColPL - 1 To 0 Step -1
                If MsfgPL.get_TextMatrix(CurRowPL, tCol) = MsfgPL.get_TextMatrix(CurRowPL, CurColPL) Then
                    StrOrgColNum = tCol
                    nwidth = nwidth + MsfgPL.get_ColWidth(tCol)
                Else
                    Exit For
                End If
            Next
            If StrOrgColNum = -1 Then
                StrOrgColNum = CurColPL
            End If
            If iOrgIndex = -1 Then iOrgIndex = CurColPL
            txtBSPL.Text = ""
            txtBSPL.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MsfgPL.Top) + MsfgPL.CellTop + 35)
            txtBSPL.Height = VB6.TwipsToPixelsY(MsfgPL.get_RowHeight(MsfgPL.Row) - 40)
            txtBSPL.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(MsfgPL.Left) + StrOrgColNum * MsfgPL.get_ColWidth(CurColPL)) + 20)
            txtBSPL.Width = VB6.TwipsToPixelsX(nwidth + MsfgPL.get_ColWidth(CurColPL) - 20)
            txtBSPL.Text = MsfgPL.get_TextMatrix(CurRowPL, CurColPL)
            txtBSPL.SelectionLength = Len(txtBSPL.Text)
            txtBSPL.Visible = True
            txtBSPL.Focus()
            Exit Sub
        End If


        frasch.Visible = False
        If (MsfgPL.Col = PLAmtCol1 And Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, PLSchCol1)) <> "") Or (MsfgPL.Col = PLAmtCol2 And Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, PLSchCol2)) <> "") Then
            If Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, MsfgPL.Col)) = "" Then Exit Sub
            If MsfgPL.Col = PLAmtCol1 Then
                tCol = PLOrgSchCol1
            Else
                tCol = PLOrgSchCol2
            End If
            pop_schgrid("P&L", Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, CInt(tCol))))
        Else

            ' The main amount columns stand in for the amount columns when PL amount column 1 has
            ' zero width.
            If MsfgPL.get_ColWidth(PLAmtCol1) = 0 And ((MsfgPL.Col = PLMainamtCol1 And Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, PLSchCol1)) <> "") Or (MsfgPL.Col = PLMainamtCol2 And Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, PLSchCol2)) <> "")) Then
                If Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, MsfgPL.Col)) = "" Then Exit Sub
                If MsfgPL.Col = PLMainamtCol1 Then
                    tCol = PLOrgSchCol1
                Else
                    tCol = PLOrgSchCol2
                End If
                pop_schgrid("P&L", Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, CInt(tCol))))
            Else
                If (MsfgPL.Col <> PLSchCol1 And MsfgPL.Col <> PLSchCol2) Or (MsfgPL.Row = getrownum("Header", 0, MsfgPL, 1)) Then
                    If (MsfgPL.MouseCol = PLDespCol1 Or MsfgPL.MouseCol = PLDespCol2) And MsfgPL.Row >= getrownum("header", 0, MsfgPL, 1) + 2 Then
                        If MsfgPL.Col = PLDespCol1 Then
                            CurCol = PLTBIndexCol1
                            sArg = PLArgCol1
                        ElseIf MsfgPL.Col = PLDespCol2 Then
                            CurCol = PLTBIndexCol2
                            sArg = PLArgCol2
                        End If
                        If Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, CurCol)) <> "" Then
                            i = FindIndexInTB(MSFgTrialBal, Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, CurCol)), Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, sArg)))
                            If i <> -1 Then
                                MnuNarrationBSPL_Click(True)
                            End If
                        End If
                    End If
                Else
                    If Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, MsfgPL.Col)) = "" Then Exit Sub
                    If MsfgPL.Col = PLSchCol1 Then
                        tCol = PLOrgSchCol1
                    Else
                        tCol = PLOrgSchCol2
                    End If
                    pop_schgrid("P&L", Trim(MsfgPL.get_TextMatrix(MsfgPL.Row, CInt(tCol))))
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MsfgPL_DblClick", False, True)
    End Sub
	
    ''' <summary>
    ''' On the schedule grid, row 0 triggers the message-368 confirmation. The schedule-number and
    ''' description actions both use the current grid contents.
    ''' </summary>
    Private Sub MsfgSch_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgSch.DblClick
        On Error GoTo ErrHandler

        If MsfgSch.Row = 0 Then
            If MsgWelrezo("368", "", "", "") = MsgBoxResult.Yes Then
                mnuSignDet_Click_event()
            End If
            Exit Sub
        End If

        ' Double-clicking a schedule number re-filters the grid to that schedule through
        ' pop_schgrid, using the row's own type text.
        If MsfgSch.Col = SchNumCol And getArgColVal(SCHORGNUM, Trim(MsfgSch.get_TextMatrix(MsfgSch.Row, SchOrgNumCol))) <> "" Then
            pop_schgrid(Trim(MsfgSch.get_TextMatrix(MsfgSch.Row, SchTypeCol)), getArgColVal(SCHORGNUM, Trim(MsfgSch.get_TextMatrix(MsfgSch.Row, SchOrgNumCol))))
        End If

        ' This check runs even after a drill-down above, and it uses MouseRow rather than Row. The
        ' original-number text is passed to FindIndexInTB untrimmed.
        If MsfgSch.MouseCol = SchDespCol And MsfgSch.MouseRow >= 2 Then
            If FindIndexInTB(MSFgTrialBal, Trim(MsfgSch.get_TextMatrix(MsfgSch.MouseRow, SchTBIndexCol)), MsfgSch.get_TextMatrix(MsfgSch.MouseRow, SchOrgNumCol)) <> -1 Then
                MnuNarrationBSPL_Click(True)
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "MsfgSch_DblClick", False, True)
    End Sub

End Class
