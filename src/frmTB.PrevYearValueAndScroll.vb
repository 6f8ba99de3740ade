' Handles grid behaviour on the trial balance form: clearing a companion grid when MSFgTrialBal
' gets focus, wheel scrolling, placing a list grid at the active cell, shifting the import frame
' on an 800-pixel-wide screen, and carrying previous-year rows from MDIItax.GrdTrBalMain(0) into
' MSFgTrialBal. GetPrevYearValue does most of the work. For each source ledger with a value in
' column 1 or 2, it finds or creates the matching parent group in MSFgTrialBal, inserts a ledger
' under it and copies the cells across. It then moves the new row into order and finishes with
' rounding, totals and a tree refresh. The routines share form-level state such as
' ExitRowColChange, CY_TBUpdate_FirstTime and the reserved stock names, and each one sends its
' errors to msglog under its own label.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

    Private Sub MSFgTrialBal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFgTrialBal.Enter
        On Error GoTo ErrHand

        ' Clearing both the group-nature marker and the MsfgCrDr contents on entry means nothing
        ' chosen earlier in the other grid carries into the trial balance edit. CrDrSelRow of -1
        ' marks that no MsfgCrDr row is selected.
        ChangedgrpNature = ""

        MsfgCrDr.Clear()
        CrDrSelRow = -1

        Exit Sub
ErrHand:
        ' The logged label says GotFocus even though the handler is wired to Enter, so search the
        ' log by that name.
        Call msglog(Err.Description & Space(10) & "MSFgTrialBal_GotFocus", False, True)
    End Sub
	
    ''' <summary>
    ''' Moves the grid's TopRow for a mouse-wheel message, but only when lp falls inside the grid
    ''' (checked by InBounds). The sign of wp sets the direction: positive wp lowers TopRow, which
    ''' scrolls toward the top. minTopRow keeps frozen or header rows from scrolling away.
    ''' </summary>
    Private Sub Scrollgrid(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal msg As Integer, ByVal wp As Integer, ByVal lp As Integer, ByRef Result As Integer, ByRef minTopRow As Integer, Optional ByVal ParentTop As Double = 0)
        On Error GoTo ErrHand
        Dim ilinescrol As Integer
        Dim iScroll As Integer

        If InBounds(lp, Me, msfg1, ParentTop) Then
            If WHEEL_SCROLL_LINES = -1 Then 'Scroll one page at a time.
                ' In page mode the step is a fixed 14 rows. For example, with TopRow at 30 and a
                ' positive wp, the new top is 16.
                ilinescrol = msfg1.TopRow - (wp / Math.Abs(wp)) * 14
            Else 'Scroll the specified number of lines at a time, not to exceed allowable limits.
                ' The step is capped at 14 so that a large system wheel setting never moves more
                ' than a page. With a setting of 3, TopRow 20 and a negative wp, the new top is
                ' 23.
                If WHEEL_SCROLL_LINES > 14 Then
                    iScroll = 14
                Else
                    iScroll = WHEEL_SCROLL_LINES
                End If
                ilinescrol = msfg1.TopRow - (wp / Math.Abs(wp)) * iScroll
            End If

            ' The target is clamped to 0..Rows-1 before grid_scrol adjusts it, so the helper never
            ' gets an index outside the grid.
            If ilinescrol < 0 Then ilinescrol = 0
            If ilinescrol > msfg1.Rows - 1 Then ilinescrol = msfg1.Rows - 1

            If (wp / Math.Abs(wp)) * iScroll < 0 Then
                ilinescrol = grid_scrol(CShort(ilinescrol), msfg1, False)
            Else
                ilinescrol = grid_scrol(CShort(ilinescrol), msfg1, True)
            End If

            If ilinescrol < minTopRow Then
                ilinescrol = minTopRow
            End If

            ' TopRow is only changed when the total row height (sumheight, in twips) fills the
            ' grid's visible height. A grid whose rows all fit never scrolls.
            If sumheight(msfg1, msfg1.Rows - 1, False) >= VB6.PixelsToTwipsY(msfg1.Height) Then
                msfg1.TopRow = ilinescrol
            End If
        End If

        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "Scrollgrid", False, True)
    End Sub

    ''' <summary>
    ''' Shows msfgReqrdList as a drop-down under the current cell of msfgMain. Only column
    ''' ListtreeParticular is visible, and it is sized to the cell width. If the list would reach
    ''' too near the bottom of the form, it opens above the cell instead.
    ''' </summary>
    Sub PlaceList(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef msfgReqrdList As AxwingridCAERPV1.Axwingrid, ByRef ListtreeParticular As Integer)
        On Error GoTo ErrHand
        Dim rowcnt As Integer

        rowcnt = msfgReqrdList.Rows

        msfgReqrdList.Visible = True

        ' ColWidth(-1) applies to every column. Zeroing them all and then widening just
        ' ListtreeParticular leaves a single visible column.
        msfgReqrdList.ColWidth(-1) = 0

        ' Height depends on row count: under 2 rows gives 700 twips, 2 to 8 rows give 300 twips
        ' each (5 rows give 1500), and 9 or more are capped at 4500 twips.
        If rowcnt < 2 Then
            msfgReqrdList.Height = VB6.TwipsToPixelsY(700)
        ElseIf rowcnt < 9 Then
            msfgReqrdList.Height = rowcnt * VB6.TwipsToPixelsY(300)
        Else
            msfgReqrdList.Height = VB6.TwipsToPixelsY(4500)
        End If

        ' CellTop, CellHeight and CellLeft are added to the twip-converted grid position, so they
        ' are treated as twips. The result is converted back to pixels for the control.
        msfgReqrdList.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfgMain.Top) + msfgMain.CellTop + msfgMain.CellHeight)
        msfgReqrdList.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfgMain.Left) + msfgMain.CellLeft)
        msfgReqrdList.ColWidth(ListtreeParticular) = msfgMain.CellWidth

        ' The list is moved above the cell when its bottom edge comes within three cell heights of
        ' the form's bottom edge. It then sits 25 twips above the cell top.
        If VB6.PixelsToTwipsY(ScreenTopOf(msfgReqrdList)) + VB6.PixelsToTwipsY(msfgReqrdList.Height) > (VB6.PixelsToTwipsY(ScreenTopOf(Me)) + VB6.PixelsToTwipsY(Me.Height)) - (3 * msfgMain.CellHeight) Then
            msfgReqrdList.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfgMain.Top) + msfgMain.CellTop - VB6.PixelsToTwipsY(msfgReqrdList.Height) - 25)
            msfgReqrdList.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfgMain.Left) + msfgMain.CellLeft)
        End If

        msfgReqrdList.Visible = True
        ' The control width is taken from the single visible column, so the list is exactly as
        ' wide as the cell it serves.
        msfgReqrdList.Width = VB6.TwipsToPixelsX(msfgReqrdList.ColWidth(ListtreeParticular))

        msfgReqrdList.BringToFront()
        ' Row 0 is selected and focus is moved to the list, so keyboard selection starts at its
        ' first entry.
        msfgReqrdList.Row = 0
        msfgReqrdList.Focus()

        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "PlaceList_frmTB", False, True)
    End Sub

    ''' <summary>
    ''' Moves FraTlyImport 600 twips left and 250 twips up, but only on a primary screen 800 pixels
    ''' wide. The shift is relative to the current position, so each call moves the frame again.
    ''' </summary>
    Private Sub fraImport800_600Setting()
        On Error GoTo ErrHand

        Dim screen_width As Integer

        Dim rs As Rectangle = Screen.PrimaryScreen.Bounds
        ' Converting pixels to twips and dividing by twips-per-pixel returns the primary screen's
        ' width in pixels.
        screen_width = VB6.PixelsToTwipsX(rs.Width) / VB6.TwipsPerPixelX()

        If screen_width <> 800 Then
            Exit Sub
        End If


        Me.FraTlyImport.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.FraTlyImport.Left) - 600)
        Me.FraTlyImport.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.FraTlyImport.Top) - 250)

        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "fraImport800_600Setting", False, True)
    End Sub

    Private Sub GetPrevYearValue()
        On Error GoTo ErrHand

        Dim Cnt, cnt2, rowcntr, rowToInsert As Integer
        Dim OIRval As String
        Dim Trgt_Old_Key, nature, particular, Arg As String
        Dim flgIRmgd As Boolean
        Dim flgInNode As Boolean
        Dim flgEpAlDuIPurch As Boolean

        Dim Src_Key As String
        Dim inGrpRowIndx As Integer

        Dim openstockID, ClosingstockID, OpStkIDManuAc, ClStkIDManuAc, StockInHandID As String

        particular = ""
        Src_Key = ""
        flgIRmgd = False

        Dim PrevExitFlagonTB As Boolean
        ' ExitRowColChange is forced to True while rows are inserted and moved. The caller's value
        ' is saved first and restored at the normal exit and in the error handler.
        PrevExitFlagonTB = ExitRowColChange
        ExitRowColChange = True

        Dim TopRowIndex As Integer

        TopRowIndex = CShort(frmTBMap.MSFgTree.TextMatrix(1, 6))
        flgEpAlDuIPurch = False

        openstockID = ""
        ClosingstockID = ""
        OpStkIDManuAc = ""
        ClStkIDManuAc = ""
        StockInHandID = ""

        ' The scan finds the rows whose column 19 names a reserved stock entry and records their
        ' column 11 index with a trailing dot. That dot makes the later prefix test exact: "3.2."
        ' matches "3.2.1" but not "3.21".
        For cnt = 8 To MSFgTrialBal.Rows - 1
            If UCase(Trim(MSFgTrialBal.TextMatrix(cnt, 19))) = UCase(Trim(sOpStkresName)) Then
                openstockID = Trim(MSFgTrialBal.TextMatrix(cnt, 11)) & "."
            ElseIf UCase(Trim(MSFgTrialBal.TextMatrix(cnt, 19))) = UCase(Trim(sClStkResName)) Then
                ClosingstockID = Trim(MSFgTrialBal.TextMatrix(cnt, 11)) & "."
            ElseIf UCase(Trim(MSFgTrialBal.TextMatrix(cnt, 19))) = UCase(Trim(sOpStkManuACresName)) Then
                OpStkIDManuAc = Trim(MSFgTrialBal.TextMatrix(cnt, 11)) & "."
            ElseIf UCase(Trim(MSFgTrialBal.TextMatrix(cnt, 19))) = UCase(Trim(sClStkManuACResName)) Then
                ClStkIDManuAc = Trim(MSFgTrialBal.TextMatrix(cnt, 11)) & "."
            ElseIf UCase(Trim(MSFgTrialBal.TextMatrix(cnt, 19))) = UCase(Trim(sStkResName)) Then
                StockInHandID = Trim(MSFgTrialBal.TextMatrix(cnt, 11)) & "."
            End If
        Next

        'to call to copy report from string to historydata which was used in tb once
        Dim strImportHistory As String
        Dim CalcImportedPerentage As Byte
        Dim ayFP As String

        strImportHistory = ""
        CalcImportedPerentage = 0

        ' This block runs only on the first update of the year; the flag is cleared afterwards.
        ' ayFP holds the previous year as a string.
        If CY_TBUpdate_FirstTime = 1 Then
            ayFP = ay_First_part - 1

            Call ImportHistorySaveToGrid("TB", True, strImportHistory)

            If Trim(strImportHistory) <> "" Then
                ' Keeps the text between the first and second "/" of the import history. For
                ' example, "TB/1100/x" gives "1100".
                strImportHistory = Mid(strImportHistory, InStr(1, strImportHistory, "/") + 1)
                If InStr(1, strImportHistory, "/") > 0 Then
                    strImportHistory = Mid(strImportHistory, 1, InStr(1, strImportHistory, "/") - 1)
                End If

                ' And binds tighter than Or here. The test is true for a previous year of 2020, or
                ' for 2021 when the history value is below 1165. The payables move also requires a
                ' vertical layout.
                If CDbl(ayFP) = 2021 And Val(strImportHistory) < 1165 Or CDbl(ayFP) = 2020 Then
                    If IsTBvertical() Then
                        Call MoveTradePayables_ToOtherPayables(MDIItax.GrdTrBalMain(0), False, ayFP)
                        CalcImportedPerentage = 1
                    End If
                End If
            End If

            CY_TBUpdate_FirstTime = 0
        End If

        ' Source data rows start at row 8. flgEpAlDuIPurch is first set from the source grid's
        ' code "2.70.02.03.00.00", skipping indexes that begin with "9".
        For cnt = 8 To MDIItax.GrdTrBalMain(0).Rows - 1
            If Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 15)) = "2.70.02.03.00.00" And InStr(1, MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 11), "9", CompareMethod.Binary) <> 1 Then
                flgEpAlDuIPurch = True
            End If


            ' Only rows with a value in column 1 or 2 are carried over. Those columns are blanked
            ' once a row has been copied, so a later run skips it.
            If Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 1)) <> "" Or Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 2)) <> "" Then
                OIRval = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 11))
                flgIRmgd = True

                'loop for finding innode 
                If IsNormalIndex(OIRval) Then
                    If Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 18)) = "N" Then 'is normal node
                        flgInNode = False

                        ' The parent index is the row index minus its last segment; for example,
                        ' "3.2.5" gives "3.2". The loop then walks upward to the nearest row
                        ' carrying that index, to read the parent's name and column 19 key.
                        Trgt_Old_Key = Mid(OIRval, 1, InStrRev(OIRval, ".") - 1)
                        For cnt2 = cnt - 1 To 8 Step -1


                            If Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt2, 11)) = Trgt_Old_Key Then
                                inGrpRowIndx = cnt2
                                particular = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt2, 4))
                                Src_Key = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt2, 19))
                                Exit For
                            End If
                        Next

                        ' A parent index that still contains a dot is a sub-group (nature "Y"). A
                        ' single-segment index is a head group ("H").
                        If InStr(1, Trgt_Old_Key, ".") > 0 Then
                            nature = "Y"
                        Else
                            nature = "H"
                        End If

                        Arg = "" 'This is for opening and closing stock , 
                        ' When the parent carries an ALTNAME argument that names a stock entry,
                        ' Arg becomes that entry's dotted index. A matching group in MSFgTrialBal
                        ' must then start with it. The manufacturing-account names are tested
                        ' first, so they win when the text could match more than one.
                        If InStr(1, Trim(MDIItax.GrdTrBalMain(0).TextMatrix(inGrpRowIndx, 21)), "#ALTNAME$", CompareMethod.Text) > 0 Then
                            Dim strAltname As String = "ALTNAME"
                            Arg = getArgColVal(strAltname, Trim(MDIItax.GrdTrBalMain(0).TextMatrix(inGrpRowIndx, 21)))

                            If InStr(1, Arg, UCase(Trim(sOpStkManuACresName)), CompareMethod.Text) > 0 Then
                                Arg = OpStkIDManuAc
                            ElseIf InStr(1, Arg, UCase(Trim(sClStkManuACResName)), CompareMethod.Text) > 0 Then
                                Arg = ClStkIDManuAc
                            ElseIf InStr(1, Arg, UCase(Trim(sOpStkresName)), CompareMethod.Text) > 0 Then
                                Arg = openstockID
                            ElseIf InStr(1, Arg, UCase(Trim(sClStkResName)), CompareMethod.Text) > 0 Then
                                Arg = ClosingstockID
                            ElseIf InStr(1, Arg, UCase(Trim(sStkResName)), CompareMethod.Text) > 0 Then
                                Arg = StockInHandID
                            Else
                                Arg = ""
                            End If

                        End If


                        ' For sub-groups, a match is accepted on the column 19 key, or on the name
                        ' (column 4) with the Arg prefix check. In both cases the nature must
                        ' agree. Head groups match directly on the parent index in column 11.
                        If nature <> "H" Then
                            For rowcntr = 8 To MSFgTrialBal.Rows - 1
                                If Trim(Src_Key) <> "" And UCase(Trim(Src_Key)) = UCase(Trim(MSFgTrialBal.TextMatrix(rowcntr, 19))) And UCase(Trim(MSFgTrialBal.TextMatrix(rowcntr, 18))) = nature Then
                                    flgInNode = True
                                    Exit For
                                ElseIf UCase(Trim(particular)) = UCase(Trim(MSFgTrialBal.TextMatrix(rowcntr, 4))) And UCase(Trim(MSFgTrialBal.TextMatrix(rowcntr, 18))) = nature Then
                                    If Arg <> "" Then
                                        If InStr(1, Trim(MSFgTrialBal.TextMatrix(rowcntr, 11)), Arg, CompareMethod.Binary) = 1 Then
                                            flgInNode = True
                                            Exit For
                                        End If
                                    Else
                                        flgInNode = True
                                        Exit For
                                    End If

                                End If
                            Next rowcntr
                        Else 'if normal node and nature=H
                            For rowcntr = 8 To MSFgTrialBal.Rows - 1
                                If UCase(Trim(Trgt_Old_Key)) = UCase(Trim(MSFgTrialBal.TextMatrix(rowcntr, 11))) And UCase(Trim(MSFgTrialBal.TextMatrix(rowcntr, 18))) = nature Then
                                    flgInNode = True
                                    Exit For
                                End If
                            Next rowcntr
                        End If


                        If flgInNode = False Then
                            ' If no matching group exists, CreateParentTree builds one from the
                            ' source parent row and returns the row to insert under.
                            rowcntr = CreateParentTree(inGrpRowIndx, Arg)
                        End If


                        MSFgTrialBal.Row = rowcntr

                        ' ToInsertLedger adds the new ledger at rowcntr + 1; every following write
                        ' targets that row.
                        ToInsertLedger(MSFgTrialBal, False)

                        MSFgTrialBal.TextMatrix(rowcntr + 1, 21) = Replace(MSFgTrialBal.TextMatrix(rowcntr + 1, 21), "#BLNKGRPLDGR$YES|", "")

                        For cnt2 = 0 To MSFgTrialBal.Cols - 1
                            ' A cell is filled when it is blank and is not column 8 or 9. Columns
                            ' 4 and 6 are always written. Column 4 is replaced, column 21 is
                            ' rebuilt from the source argument column, and columns 10 and 23 are
                            ' handled after this loop.
                            If Trim(MSFgTrialBal.TextMatrix(rowcntr + 1, cnt2)) = "" And (cnt2 <> 8 And cnt2 <> 9) Or cnt2 = 4 Or cnt2 = 6 Then

                                If cnt2 = 4 Then
                                    MSFgTrialBal.TextMatrix(rowcntr + 1, cnt2) = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt, cnt2))
                                ElseIf cnt2 = 21 Then
                                    Call RestoreArgColFromGrdTrialBalMain(cnt, rowcntr + 1)
                                ElseIf cnt2 = 10 Or cnt2 = 23 Then
                                Else
                                    MSFgTrialBal.TextMatrix(rowcntr + 1, cnt2) = MSFgTrialBal.TextMatrix(rowcntr + 1, cnt2) & Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt, cnt2))
                                End If
                            End If
                        Next


                        ' Column 23 receives the source column 10 value, with the "#DEFAULT$YES|"
                        ' tag appended when the source row has it. If column 10 is blank, the
                        ' source column 23 is used instead.
                        If Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 10)) <> "" Then
                            MSFgTrialBal.TextMatrix(rowcntr + 1, 23) = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 10))
                            If InStr(1, MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 21), "#DEFAULT$YES|", CompareMethod.Text) > 0 Then
                                MSFgTrialBal.TextMatrix(rowcntr + 1, 23) = MSFgTrialBal.TextMatrix(rowcntr + 1, 23) & "#DEFAULT$YES|"
                            End If
                        ElseIf Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 23)) <> "" Then
                            MSFgTrialBal.TextMatrix(rowcntr + 1, 23) = Trim(MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 23))
                        End If


                        MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 1) = ""
                        MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 2) = ""
                        MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 8) = ""
                        MDIItax.GrdTrBalMain(0).TextMatrix(cnt, 9) = ""

                        filling_msfgroundoff(MSFgTrialBal.TextMatrix(rowcntr + 1, 1), MSFgTrialBal.TextMatrix(rowcntr + 1, 2), MSFgTrialBal.TextMatrix(rowcntr + 1, 11), True, False)
                        FillStockArg(MSFgTrialBal, rowcntr + 1, rowcntr + 1, False)

                        'move rows according to order
                        rowToInsert = -1
                        ' FindMoveRow returns the position that keeps the new ledger in order.
                        ' Only a positive result moves the row.
                        FindMoveRow(rowcntr + 1, rowToInsert)

                        If rowToInsert > 0 Then
                            MSFgTrialBal.RowPosition(rowcntr + 1) = rowToInsert
                        End If
                    End If

                End If
            End If
        Next

        ' After the payables move, GetPrevYearValueVC replaces the usual rounding and totalling.
        If CalcImportedPerentage = 1 Then
            GetPrevYearValueVC(True)
        Else

            Call trial_msfgroundoff(MSFgTrialBal, RoundOffToRs, True)

            Call OldTotalYRCH(MSFgTrialBal)

        End If

        ' From 2021 the flag is recomputed from MSFgTrialBal. It is limited to rows of that code
        ' whose column 20 is "A" or "L" and that hold a value in column 1 or 2.
        If ay_First_part >= 2021 Then
            flgEpAlDuIPurch = False
            For cnt = 8 To MSFgTrialBal.Rows - 1
                If Trim(MSFgTrialBal.TextMatrix(cnt, 15)) = "2.70.02.03.00.00" And InStr(1, MSFgTrialBal.TextMatrix(cnt, 11), "9", CompareMethod.Binary) <> 1 Then
                    If Trim(MSFgTrialBal.TextMatrix(cnt, 20)) = "A" Or Trim(MSFgTrialBal.TextMatrix(cnt, 20)) = "L" Then
                        If Trim(MSFgTrialBal.TextMatrix(cnt, 1)) <> "" Or Trim(MSFgTrialBal.TextMatrix(cnt, 2)) <> "" Then
                            flgEpAlDuIPurch = True
                        End If
                    End If
                End If
            Next
        End If

        Dim strChkArg As String = "PREVYEAR"
        ' The special rows are rebuilt only when frmmain.msfg1 row 1, column 23 has PREVYEAR set
        ' to YES.
        If UCase(getArgColVal(strChkArg, Trim(frmmain.msfg1.TextMatrix(1, 23)))) = "YES" Then
            SpecialRowsYRCH(flgEpAlDuIPurch, False)
        End If


        ' The tree refresh needs at least one data row beyond the eight fixed rows.
        If MSFgTrialBal.Rows > 8 Then
            Call UpdateTreeView(MSFgTrialBal, 8, 0, False)
        End If

        ExitRowColChange = PrevExitFlagonTB

        trailbal_appearence(0, False)

        Exit Sub
ErrHand:
        ExitRowColChange = PrevExitFlagonTB
        Call msglog(Err.Description & Space(10) & "GetPrevYearValue", False, True)
    End Sub
			
End Class
