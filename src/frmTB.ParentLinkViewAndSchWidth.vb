' Compiled only when CABFREE is not defined, these frmTB routines work on the trial-balance grid
' MSFgTrialBal, whose data rows start at row 8, and on the schedule grid MsfgSch. One routine
' fills parent links and sets the grid up for linking, another rebuilds the trial balance in
' vertical form by applying rules read into a temporary grid, a third sizes and centres the
' schedule grid and its buttons, and the last finds where a parent's block of child rows ends.
' Each routine traps errors and logs the message with its own name through msglog.
#If Not CABFREE Then

Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form








    ''' <summary>
    ''' Fills parent links for every qualifying row, then adjusts menus, column widths and
    ''' form-level state so the grid is ready for linking.
    ''' </summary>
    Private Sub ViewParentLinkColumn()

        On Error GoTo ERR1

        Dim ColLoop As Integer
        Dim sResName As String
        Dim TopRow As Double


        sResName = ""
        ' The For limit is evaluated once, on entry, so rows added by FillParent past the original
        ' end are not visited.
        For ColLoop = 8 To MSFgTrialBal.Rows - 1
            If IsNormalIndex(MSFgTrialBal.TextMatrix(ColLoop, TBmaincols.ResName)) Then
                If MSFgTrialBal.TextMatrix(ColLoop, TBmaincols.Parent) = "H" Then
                    sResName = MSFgTrialBal.TextMatrix(ColLoop, TBmaincols.ResName)
                    Call FillParent(ColLoop, sResName, "")
                    ' Stepping back makes the same row index be tested again after FillParent
                    ' returns, so the loop moves on only once that row no longer passes both
                    ' tests.
                    ColLoop = ColLoop - 1
                End If
            End If
        Next

        ' The match is case-insensitive; the click handler runs only when the menu caption
        ' currently equals HidePYStr.
        If UCase(mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text) = UCase(HidePYStr) Then Call mnuShowhideOldCol_Click()

        If FinalAccountsLinks = False Then
            Call mnuMapResName_Click()

        End If

        ' Moves the visible width from ChildResName onto selResName; for example, widths 0 and
        ' 1500 become 1500 and 0. Nothing changes if selResName already shows or ChildResName is
        ' hidden.
        If MSFgTrialBal.ColWidth(TBmaincols.selResName) = 0 And MSFgTrialBal.ColWidth(TBmaincols.ChildResName) > 0 Then
            MSFgTrialBal.ColWidth(TBmaincols.selResName) = MSFgTrialBal.ColWidth(TBmaincols.ChildResName)
            MSFgTrialBal.ColWidth(TBmaincols.ChildResName) = 0
        End If

        copiedString = ""
        LoadParentGrid = 1  ' set the value of variabe to 1 to update the MapResName when Row changes
        MSFgTrialBal.Row = 8
        TopRow = MSFgTrialBal.CellTop
        Exit Sub
ERR1:
        msglog(Err.Description & Space(10) & "ViewParentLinkColumn", False, True)
    End Sub

    ''' <summary>
    ''' ConvertHorztoVertic stays True for the whole conversion and is reset on both the normal and
    ''' the error exit.
    ''' </summary>
    Private Sub ConvertHorizontalToVertical_Click()
        On Error GoTo Err1

        ConvertHorztoVertic = True
        Dim TopRow As Double
        Dim icurindex As Integer
        Dim isvisible As Boolean
        Dim iloop As Integer
        Dim trjav As Boolean
        Dim ColHeading(25) As String

        '**************** initialies the settings from the vertical TB ******************************
        DefaultSettingsForVerticalTB()
        Call LoadMapGrid()
        NumberResName(True)


        ' For years from 2019 on, the fixed-asset row is renamed; GetRowWithReservename gives -1
        ' when no row matches, and then nothing is changed.
        If ay_First_part >= 2019 AndAlso IsTBvertical() Then
            iloop = GetRowWithReservename(sFxdAsstResName, -1, False)
            If iloop <> -1 Then
                MSFgTrialBal.TextMatrix(iloop, TBmaincols.Particulars) = sPropPlantEquipResName
                ' The index text is the row's IndexNo followed by the new name, so IndexNo "12"
                ' gives "12" plus sPropPlantEquipResName.
                MSFgTrialBal.TextMatrix(iloop, TBmaincols.IndexResName) = MSFgTrialBal.TextMatrix(iloop, TBmaincols.IndexNo) & sPropPlantEquipResName
                MSFgTrialBal.TextMatrix(iloop, TBmaincols.fxdasstorgresname) = sPropPlantEquipResName
            End If
        End If

        isvisible = MSFgTrialBal.Visible
        ' The grid is hidden during the rebuild, and its earlier visibility is restored afterwards
        ' instead of simply being set True.
        MSFgTrialBal.Visible = False

        ' A new element of the MsfgInter control array, at UBound + 1, is used as an empty scratch
        ' grid for the rules file and is unloaded once the rules are applied.
        icurindex = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(icurindex)
        frmmain.MsfgInter(icurindex).Name = getArrayGridname(frmmain.MsfgInter(icurindex).Name, (icurindex))
        frmmain.MsfgInter(icurindex).Rows = 0
        frmmain.MsfgInter(icurindex).Cols = 0

        ' caniE is saved, held False only for the file read, then restored.
        trjav = caniE
        caniE = False
        ''Version 4.0 - Current Year Balance Sheet can't be in horizontal format.
        ''Compulsorily convert current year to vertical format - as horizontal format is not Balancing.
        ''05.05.2017.
        Call FileReadWrite(curdir1 & "\trialBal\" & "Balsheet" & getCurBStype() & ".txt", True, 25, "", "RA", ColHeading, "", frmmain.MsfgInter(icurindex), "", "", False, False, "ConvertHorizontalToVertical_Click", False, Nothing)
        caniE = trjav

        ' The rule block runs from the TBRulesHeader row to the TBRulesEnd row; the bounds are
        ' looked up again for each step, so later steps see the grid as the previous filter left
        ' it.
        Call FilterRulesgridBasedOnAY(frmmain.MsfgInter(icurindex), getrownum("TBRulesHeader", 0, frmmain.MsfgInter(icurindex), 1), getrownum("TBRulesEnd", 0, frmmain.MsfgInter(icurindex), 1))

        ''Filltering rules based on Current balance status

        FilterRulesgridBasedCurstatus(frmmain.MsfgInter(icurindex), getrownum("TBRulesHeader", 0, frmmain.MsfgInter(icurindex), 1), getrownum("TBRulesEnd", 0, frmmain.MsfgInter(icurindex), 1))

        ApplyVerticalBSPrepareRulesOnTB(MSFgTrialBal, frmmain.MsfgInter(icurindex), getrownum("TBRulesHeader", 0, frmmain.MsfgInter(icurindex), 1), getrownum("TBRulesEnd", 0, frmmain.MsfgInter(icurindex), 1), False)

        ' Totals, previous-year totals, the tree view from row 8 and the appearance are refreshed
        ' only after the rules have changed the grid.
        Call TrailBal_Total(MSFgTrialBal, False)
        Call OldTotalYRCH(MSFgTrialBal)
        Call UpdateTreeView(MSFgTrialBal, 8, 0, False)

        Call trailbal_appearence(0, False)


        frmmain.MsfgInter.Unload(icurindex)

        MSFgTrialBal.TopRow = 8
        TopRow = MSFgTrialBal.CellTop
        MSFgTrialBal.Visible = isvisible

        ConvertHorztoVertic = False
        Exit Sub
Err1:
        ConvertHorztoVertic = False
        msglog(Err.Description & Space(10) & "ConvertHorizontalToVertical_Click", False, True)
        ' The scratch grid is unloaded only when its index is a loaded element, so a failure
        ' before Load does not unload anything.
        If icurindex > 0 AndAlso icurindex <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(icurindex)
    End Sub
    ''' <summary>
    ''' Each call appends one more heading row to MsfgSch before sizing the columns.
    ''' </summary>
    Public Sub SetSchColWidth()
        On Error GoTo err1
        Dim cmdwidth As Integer, totwidth As Integer, strtleft As Integer, colloop As Integer
        Dim sSchStyle As String, sSchLevel As String, strhead As String
        Dim PrvYrView As Boolean
        sSchStyle = UCase(GetOptionsGridValue(OptGrdSchStyle))
        sSchLevel = GetOptionsGridValue(OptGrdSchLevel)


        Call MsfgSch.AddItem("")        ''assigning heading at that  grid bottom
        strhead = getHeadingValue()

        For colloop = 0 To MsfgSch.Cols - 1
            MsfgSch.TextMatrix(MsfgSch.Rows - 1, colloop) = strhead
            MsfgSch.Row = MsfgSch.Rows - 1
            MsfgSch.Col = colloop
            MsfgSch.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        Next

        ' With the selection spanning all columns and FillStyle set to repeat, the bold, alignment
        ' and colour settings apply to the whole heading row; FillStyle then returns to single, so
        ' later Cell settings touch only one cell.
        MsfgSch.Row = MsfgSch.Rows - 1
        MsfgSch.MergeRow(MsfgSch.Row) = True
        MsfgSch.RowHeight(MsfgSch.Rows - 1) = 400
        MsfgSch.Col = 0
        MsfgSch.ColSel = MsfgSch.Cols - 1
        MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
        MsfgSch.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        MsfgSch.CellFontBold = True
        MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle((&H80000008))
        MsfgSch.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle

        ''Prev Yr Checking
        If UCase(Trim(GetOptionsGridValue(OptGrdPrevYrView))) = "YES" Then
            PrvYrView = True
        End If

        MsfgSch.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / 1.352708)
        ' pictooltip takes the current cell's font so that the text passed to txtsettings below is
        ' measured in that font.
        pictooltip.Font = VB6.FontChangeBold(pictooltip.Font, MsfgSch.CellFontBold)
        pictooltip.Font = VB6.FontChangeItalic(pictooltip.Font, MsfgSch.CellFontItalic)
        pictooltip.Font = VB6.FontChangeSize(pictooltip.Font, MsfgSch.CellFontSize)
        pictooltip.Font = VB6.FontChangeName(pictooltip.Font, MsfgSch.CellFontName)
        If sSchStyle = "SEPARATE COLUMNS" Then
            If UCase(Trim(sSchLevel)) = "YES" Then
                ' Widths are fractions of the grid width; at 9000 twips this branch gives about
                ' 2571 for the description, 1442 for Dr and Cr, 1262 (1442 − 180) for Dr1 and Cr1,
                ' and 444 for the number column. A level other than YES or NO leaves these widths
                ' unchanged.
                MsfgSch.ColWidth(SchDespCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 3.5

                MsfgSch.ColWidth(SchDrCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 6.239011
                MsfgSch.ColWidth(SchCrCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 6.239011
                MsfgSch.ColWidth(SchDrCol1) = VB6.PixelsToTwipsX(MsfgSch.Width) / 6.239011 - VB6.PixelsToTwipsX(MsfgSch.Width) / 50
                MsfgSch.ColWidth(SchCrCol1) = VB6.PixelsToTwipsX(MsfgSch.Width) / 6.239011 - VB6.PixelsToTwipsX(MsfgSch.Width) / 50
                MsfgSch.ColWidth(SchNumCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 20.27678

            ElseIf UCase(Trim(sSchLevel)) = "NO" Then
                MsfgSch.ColWidth(SchDespCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 2.5

                MsfgSch.ColWidth(SchDrCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 6
                MsfgSch.ColWidth(SchCrCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 6
                MsfgSch.ColWidth(SchNumCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 15
            End If
            If PrvYrView = True Then
                MsfgSch.ColWidth(PrevSchDrCol) = txtsettings("Previous Yr.(Dr)", pictooltip, False, True) - 100
                MsfgSch.ColWidth(PrevSchCrCol) = MsfgSch.ColWidth(PrevSchDrCol)
            End If
        ElseIf sSchStyle = "SINGLE COLUMN" Then
            If UCase(Trim(sSchLevel)) = "YES" Then
                MsfgSch.ColWidth(SchDespCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 2.5

                MsfgSch.ColWidth(SchRsCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 6
                MsfgSch.ColWidth(SchRsCol1) = VB6.PixelsToTwipsX(MsfgSch.Width) / 6
                MsfgSch.ColWidth(SchNumCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 15
            ElseIf UCase(Trim(sSchLevel)) = "NO" Then
                MsfgSch.ColWidth(SchDespCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 2

                MsfgSch.ColWidth(SchRsCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 6
                MsfgSch.ColWidth(SchNumCol) = VB6.PixelsToTwipsX(MsfgSch.Width) / 15
            End If
            If PrvYrView = True Then
                MsfgSch.ColWidth(PrevSchDrCol) = txtsettings("Previous Year", pictooltip, False, True)
                MsfgSch.ColWidth(PrevSchCrCol) = 0
            End If
        End If
        ' These columns are always hidden, whatever the style.
        MsfgSch.ColWidth(SchOrgNumCol) = 0
        MsfgSch.ColWidth(SchTBIndexCol) = 0
        MsfgSch.ColWidth(SchTypeCol) = 0

        If PrvYrView = False Then
            MsfgSch.ColWidth(PrevSchDrCol) = 0
            MsfgSch.ColWidth(PrevSchCrCol) = 0
        End If

        ' totwidth starts at 0 and sums every column, hidden ones adding nothing.
        For colloop = 0 To MsfgSch.Cols - 1
            totwidth = totwidth + MsfgSch.ColWidth(colloop)
        Next
        ''stting the width with the given gap
        MsfgSch.Width = VB6.TwipsToPixelsX(totwidth + (VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / 30.72))
        ' The frame gets twice the grid's extra margin, is centred on the screen, and the grid is
        ' centred inside it.
        frasch.Width = VB6.TwipsToPixelsX(totwidth + (VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / 15.36))
        frasch.Left = VB6.TwipsToPixelsX(((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / 2) - (VB6.PixelsToTwipsX(frasch.Width) / 2)))
        MsfgSch.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(frasch.Width) / 2) - (VB6.PixelsToTwipsX(MsfgSch.Width) / 2))
        imgclose.Item(1).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frasch.Width) - (VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / 38.4))
        ''setting  the positions to the cmdbuttons
        cmdwidth = VB6.PixelsToTwipsX(MsfgSch.Width) / CmdSchView.Count
        For colloop = 0 To CmdSchView.Count - 1
            CmdSchView.Item(colloop).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(MsfgSch.Left) + strtleft + (cmdwidth / 2) - (VB6.PixelsToTwipsX(CmdSchView.Item(colloop).Width) / 2))
            strtleft = cmdwidth + strtleft
        Next

        Exit Sub
err1:
        msglog(Err.Description & Space(10) & "SetSchColWidth", False, True)
    End Sub

    ''' <summary>
    ''' Returns -1 unless currow is a "Y" parent and none of its following deeper rows has a
    ''' positive current Dr or Cr amount; then it returns the index of the last such row.
    ''' </summary>
    Function CheckForCurYearChild(ByVal MSFgTrialBalAdj As AxwingridCAERPV1.Axwingrid, ByVal currow As Integer, ByVal dot_count As Integer) As Integer
        On Error GoTo err1
        CheckForCurYearChild = -1
        Dim loopstart As Integer

        If MSFgTrialBalAdj.TextMatrix(currow, TBmaincols.Parent) = "Y" Then
            For loopstart = currow + 1 To MSFgTrialBalAdj.Rows - 1
                ' Depth is the dot count, trimmed length minus length without dots; "A.B.C" gives
                ' 5 − 3 = 2. A row that is not deeper than dot_count ends the block.
                If (Len(Trim(MSFgTrialBalAdj.TextMatrix(loopstart, TBmaincols.ResName))) - Len(Replace(Trim(MSFgTrialBalAdj.TextMatrix(loopstart, TBmaincols.ResName)), ".", "")) > dot_count) Then
                    ' Val turns non-numeric text into 0, and negative amounts are not counted, so
                    ' only a positive amount causes the -1 result.
                    If Val(MSFgTrialBalAdj.TextMatrix(loopstart, TBmaincols.CurCrAmt)) > 0 Or Val(MSFgTrialBalAdj.TextMatrix(loopstart, TBmaincols.CurDrAmt)) > 0 Then
                        Exit Function
                    End If
                Else
                    Exit For
                End If
            Next
            ' After an Exit For this is the last deeper row; if the loop runs to the grid's end it
            ' is Rows − 1; if no row follows or the next row is not deeper, it is currow itself.
            Return (loopstart - 1)
        End If
        Exit Function
err1:
        msglog(Err.Description & Space(10) & "CheckForCurYearChild", False, True)
    End Function

End Class
#End If
