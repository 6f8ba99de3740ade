' Copies one heading's block of rows from the trial-balance grid MSFgTrialBalAdj into one side of
' the balance-sheet grid MsfgBS, laying out group heads, indented children, group totals and
' schedule numbers. BS_search_TB finds the first heading whose name matches search_str, then walks
' the rows beneath it and writes each kept row to the next free MsfgBS row. While it walks, it
' remembers the current group head and that group's last child, so that when the next group or the
' end of the block is reached the group's total can be moved, added as a new row or dropped. Rows
' marked for scheduling go to PL_BS_Sch with a running schedule number carried in SchOrg_Num.
' NegAmount is set when any copied net amount is negative.
#Region "Imports"

Imports wingridCAERPV1
#End Region

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Variables"

    'for storing column no. in global variables


#End Region

#Region "Trial Balance Functions - Which are unused and but still kept for reference purpose"
    ''' <summary>
    ''' search_str is matched against the TB name column 4, and dest_col picks which MsfgBS column
    ''' set is filled. Target_str "Dr" or "Cr" picks the sign of the net amount, and heading_row is
    ''' the first MsfgBS row searched for a free slot. SchOrg_Num is incremented for each schedule
    ''' created, and NegAmount is only ever set to True here, never cleared. Any runtime error jumps
    ''' to errHandle.
    ''' </summary>
    Private Sub BS_search_TB(ByRef SchOrg_Num As Integer, ByVal search_str As String, ByVal dest_col As Integer, ByVal Target_str As String, ByVal heading_row As Integer, ByRef NegAmount As Boolean)
        'To copy the contents for Form TB 1, 2, 3 to BS/PL
        'In this function we will only copy the Ledger Accounts, and check for existing SCHEDULE Detail for it
        'In case the Schedule exists, we will make the changes to be stored for this Sch Detail

        On Error GoTo errHandle
        ' H is the current TB row and h1 the heading scan row. h2 is the MsfgBS row being written,
        ' O is the MsfgBS row of the current group head, s is its last child row and J counts that
        ' group's children.
        Dim H, h1, h2, H3, TBNarr, i, J, m, O, s As Integer
        Dim NarrOn As Integer
        Dim fstHeadingFound As Boolean
        Dim ArgCol, iAmtCol, iMainAmtCol, iPrevAmtCol, iTBIndexCol, OrgSchCol, SchCol As Integer
        Dim ThisHeadLevel, WantLevel, tlen As Integer
        Dim BgHistoricAmt As String, MainHeadAcName As String = ""
        Dim iTrueCurAmt, iTrueSchAmt, iTrueDiffAmt As String
        Dim iCurAmtCol, iSchAmtCol, iConvertAmt, iIsPrevAmtAvail As Integer
        Dim bIsAnySchShown As Boolean
        Dim CheckSchLevel As String
        Dim bIdentifyPrevRow As Boolean
        Dim bIdentifyPreviousTotalRow As Boolean

        bIsAnySchShown = False

        'Get User Schedule Level Become Schedule
        CheckSchLevel = GetOptionsGridValue(OptGrdSchBSLevel)

        ' Any option value other than NO lets rows two levels deep become schedules. Rows deeper
        ' than WantLevel are never copied (see the NarrOn test below).
        If UCase(CheckSchLevel) = "NO" Then
            WantLevel = 1
        Else
            WantLevel = 2
        End If

        fstHeadingFound = False
        J = 0

        ' Each BS side has its own set of description, amount, index, schedule and argument
        ' columns. If dest_col matches neither side, all of these stay 0.
        If dest_col = BSDespCol1 Then
            SchCol = BSSchCol1
            iAmtCol = BSAmtCol1
            iMainAmtCol = BSMainamtCol1
            iPrevAmtCol = BSPrevAmtCol1
            iTBIndexCol = BSTBIndexCol1
            OrgSchCol = BSOrgSchCol1
            ArgCol = BSArgCol1
        ElseIf dest_col = BSDespCol2 Then
            SchCol = BSSchCol2
            iAmtCol = BSAmtCol2
            iMainAmtCol = BSMainamtCol2
            iPrevAmtCol = BSPrevAmtCol2
            iTBIndexCol = BSTBIndexCol2
            OrgSchCol = BSOrgSchCol2
            ArgCol = BSArgCol2
        End If

        TBNarr = 1
        ' A trimmed index-column value of "8" marks the end of usable TB rows. At the heading scan
        ' it leaves the method. Inside a block it ends the block. Scanning starts at grid row 8.
        Dim strBlankCol11ForHead = CStr(8)
        For h1 = 8 To MSFgTrialBalAdj.Rows - 1

            If Trim(MSFgTrialBalAdj.get_TextMatrix(h1, 11)) = strBlankCol11ForHead Then
                Exit Sub
            End If

            ' A heading matches on its name (case-insensitive) plus type "H" in column 18. Its
            ' index in column 11 is read as the level number that the rows of its block must begin
            ' with.
            If UCase(Trim(MSFgTrialBalAdj.get_TextMatrix(h1, 4))) = UCase(search_str) And (Trim(MSFgTrialBalAdj.get_TextMatrix(h1, 18)) = "H") Then
                fstHeadingFound = False
                ThisHeadLevel = CShort(Trim(MSFgTrialBalAdj.get_TextMatrix(h1, 11)))
                '************ For the First Heading Only
                'PURPOSE : To process all rows/ledgers (Lines with blank heading columns) before finding a heading
                ' in the Trial Balance
                For H = h1 + 1 To MSFgTrialBalAdj.Rows - 1

                    If Trim(MSFgTrialBalAdj.get_TextMatrix(H, 11)) = strBlankCol11ForHead Then
                        Exit For
                    End If

                    ' A row belongs to the block when its index text begins with the heading
                    ' number. It is copied only if it has a value in columns 8, 9, 1 or 2, or a
                    ' true DONTDELETE flag. Rows of the block that fail this test fall into
                    ' neither branch and are passed over.
                    If InStr(1, Trim(MSFgTrialBalAdj.get_TextMatrix(H, 11)), CStr(ThisHeadLevel)) = 1 And _
                        ((Trim(MSFgTrialBalAdj.get_TextMatrix(H, 8)) <> "") Or (Trim(MSFgTrialBalAdj.get_TextMatrix(H, 9)) <> "") Or _
                        (Trim(MSFgTrialBalAdj.get_TextMatrix(H, 1)) <> "") Or (Trim(MSFgTrialBalAdj.get_TextMatrix(H, 2)) <> "") Or (InStr(1, Trim(MSFgTrialBalAdj.get_TextMatrix(H, 21)), "#DONTDELETE$" & TrueVal & "|") > 0)) Then
                        h2 = -1
                        ' The destination is the first row at or below heading_row whose
                        ' description and index cells are both blank. If no row qualifies, a new
                        ' row is appended.
                        For i = heading_row To MsfgBS.Rows - 1
                            If (Trim(MsfgBS.get_TextMatrix(i, dest_col)) = "" And Trim(MsfgBS.get_TextMatrix(i, iTBIndexCol)) = "") Then
                                h2 = i
                                Exit For
                            End If
                        Next i

                        If h2 = -1 Then
                            MsfgBS.AddItem("")
                            h2 = MsfgBS.Rows - 1
                        End If
                        ' For Dr the net is column 8 minus column 9, and the previous-year figure
                        ' is column 1 minus column 2. Cr swaps both pairs, so the same balance
                        ' shows with the opposite sign.
                        If Target_str = "Dr" Then
                            iCurAmtCol = 8 : iSchAmtCol = 9 : iConvertAmt = 1 : iIsPrevAmtAvail = 2
                        ElseIf Target_str = "Cr" Then
                            iCurAmtCol = 9 : iSchAmtCol = 8 : iConvertAmt = 2 : iIsPrevAmtAvail = 1
                        End If


                        bIsAnySchShown = False


                        ' NarrOn counts the dots in the index, giving the depth below the heading.
                        ' For example, "3.1.2" has length 5 and length 3 without dots, so NarrOn
                        ' is 2. NarrOn 1 is a group directly under the heading.
                        iTrueCurAmt = Trim(MSFgTrialBalAdj.get_TextMatrix(H, 11))
                        H3 = Len(iTrueCurAmt)
                        tlen = Len(Replace(iTrueCurAmt, ".", ""))
                        NarrOn = H3 - tlen

                        iTrueCurAmt = Trim(MSFgTrialBalAdj.get_TextMatrix(H, iCurAmtCol))
                        iTrueSchAmt = Trim(MSFgTrialBalAdj.get_TextMatrix(H, iSchAmtCol))

                        'Loop will check for the "," and replace it by " " empty string
                        iTrueCurAmt = Replace(iTrueCurAmt, ",", "")
                        iTrueSchAmt = Replace(iTrueSchAmt, ",", "")

                        ' Commas are removed first because Val stops reading at a comma, so
                        ' "1,250" alone would read as 1. Example: a Dr row with "1,250.00" and
                        ' "200" gives a net of 1050. The result is kept as a string and compared
                        ' as a number below.
                        iTrueDiffAmt = Val(iTrueCurAmt) - Val(iTrueSchAmt)

                        BgHistoricAmt = Val(Replace(MSFgTrialBalAdj.get_TextMatrix(H, iConvertAmt), ",", "")) - Val(Replace(MSFgTrialBalAdj.get_TextMatrix(H, iIsPrevAmtAvail), ",", ""))

                        ' Because NegAmount is never reset here, the caller has to clear it before
                        ' the call if it wants a result for this heading alone.
                        If iTrueDiffAmt < 0 Then
                            NegAmount = True
                        End If

                        If NarrOn <= WantLevel Then
                            '***************** To copy the Narration
                            iTrueCurAmt = Replace(MSFgTrialBalAdj.get_TextMatrix(H, 6), "+", "")
                            MsfgBS.set_TextMatrix(h2, dest_col, Replace(iTrueCurAmt, "-", ""))
                            CallCheckAndAddArgumentsToBS(MSFgTrialBalAdj, MsfgBS, H, 21, h2, ArgCol)
                            '***************** To copy the Narration option
                            iTrueSchAmt = ""
                            MsfgBS.set_TextMatrix(h2, ArgCol, "#NARRTEXT$" & getArgColVal("NARRTEXT", MSFgTrialBalAdj.get_TextMatrix(H, 21)) & "|")
                            MsfgBS.set_TextMatrix(h2, ArgCol, MsfgBS.get_TextMatrix(h2, ArgCol) & "#NARROPT$" & getArgColVal("NARROPT", MSFgTrialBalAdj.get_TextMatrix(H, 21)) & "|")
                            MsfgBS.set_TextMatrix(h2, iTBIndexCol, MSFgTrialBalAdj.get_TextMatrix(H, 11))
                            ' A level-1 row opens a new group. A matching TB column 22 value marks
                            ' the group as LESS, which is used for the level-2 handling further
                            ' down.
                            If NarrOn = 1 Then
                                If UCase(Trim(MSFgTrialBalAdj.get_TextMatrix(H, 22))) = UCase(sCaptAcResName) Then
                                    MainHeadAcName = "LESS"
                                Else
                                    MainHeadAcName = ""
                                End If
                                ' The previous group (head at O, last child at s, J children) is
                                ' closed only when it has children and its head is not the row
                                ' just above the new one.
                                If fstHeadingFound And (h2 - 1) <> O And J > 0 Then
                                    bIdentifyPreviousTotalRow = False
                                    bIdentifyPrevRow = False

                                    ' ##Show total options: If present in last header then skip header and do not show totals
                                    If Trim(MsfgBS.get_TextMatrix(O, iTBIndexCol)) <> "" And Trim(MsfgBS.get_TextMatrix(O, iTBIndexCol)) <> "*T" Then
                                        ' The options are read from the TB row of the previous
                                        ' head, found through its stored index and arguments.
                                        ' TOTALINNEWROW takes priority over REMOVETOTAL.
                                        If getArgColVal("TOTALINNEWROW", MSFgTrialBalAdj.get_TextMatrix(FindIndexInTB(MSFgTrialBalAdj, MsfgBS.get_TextMatrix(O, iTBIndexCol), MsfgBS.get_TextMatrix(O, ArgCol)), 21)) = TrueVal Then
                                            bIdentifyPrevRow = True
                                        Else
                                            If getArgColVal("REMOVETOTAL", MSFgTrialBalAdj.get_TextMatrix(FindIndexInTB(MSFgTrialBalAdj, MsfgBS.get_TextMatrix(O, iTBIndexCol), MsfgBS.get_TextMatrix(O, ArgCol)), 21)) = TrueVal Then
                                                bIdentifyPreviousTotalRow = True
                                            End If
                                        End If
                                    End If

                                    ' With more than one child, a "*T" total row is inserted just
                                    ' above the free row and h2 moves down by one, so the new
                                    ' group still lands on a free row. The "*" in its index keeps
                                    ' it out of the last-real-row search further down.
                                    If bIdentifyPrevRow = True Then
                                        If J > 1 Then
                                            'Add a total line
                                            h2 = h2 + 1
                                            MsfgBS.AddItem("", h2 - 1)
                                            MsfgBS.set_TextMatrix(h2 - 1, iTBIndexCol, "*T")
                                            MsfgBS.set_TextMatrix(h2 - 1, iAmtCol, MsfgBS.get_TextMatrix(O, iMainAmtCol))
                                            MsfgBS.set_TextMatrix(h2 - 1, ArgCol, MsfgBS.get_TextMatrix(h2 - 1, ArgCol) & "#TOTAL$GRP|" & "#TOTALCOLUMN$" & iAmtCol & "|")
                                            MsfgBS.Row = h2 - 1
                                            MsfgBS.Col = iAmtCol
                                            MsfgBS.ColSel = iAmtCol
                                            MsfgBS.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                                        End If
                                    Else
                                        ' By default the head's total is moved onto the last
                                        ' child's main-amount column so it prints at the foot of
                                        ' the group. With a single child, the child amount on the
                                        ' row above h2 is cleared so the figure does not appear
                                        ' twice.
                                        If bIdentifyPreviousTotalRow = False Then
                                            MsfgBS.set_TextMatrix(s, iMainAmtCol, MsfgBS.get_TextMatrix(O, iMainAmtCol))

                                            If J > 1 Then
                                                MsfgBS.Row = s
                                                MsfgBS.Col = iMainAmtCol
                                                MsfgBS.ColSel = iMainAmtCol
                                                MsfgBS.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                                            ElseIf J = 1 Then
                                                MsfgBS.set_TextMatrix(h2 - 1, iAmtCol, "")
                                            End If
                                        End If
                                    End If
                                    ' The head's own main amount is always cleared once the group
                                    ' closes. Unless REMOVETOTAL is set, the last child row is
                                    ' tagged as the group total for its amount column.
                                    MsfgBS.set_TextMatrix(O, iMainAmtCol, "")
                                    If bIdentifyPreviousTotalRow = False Then
                                        MsfgBS.set_TextMatrix(s, ArgCol, MsfgBS.get_TextMatrix(s, ArgCol) & "#TOTAL$GRP|" & "#TOTALCOLUMN$" & iAmtCol & "|")
                                    End If
                                End If
                                'Update main heading
                                If fstHeadingFound = True And MsfgBS.get_TextMatrix(O, OrgSchCol) = "" Then
                                    AddNarrationBS(MsfgBS, getArgColVal("NARRTEXT", MsfgBS.get_TextMatrix(O, ArgCol)), getArgColVal("NARROPT", MsfgBS.get_TextMatrix(O, ArgCol)), h2, "", Trim(MsfgBS.get_TextMatrix(O, iTBIndexCol)), dest_col, "Y", False, False)
                                    For m = h2 + 1 To MsfgBS.Rows - 1
                                        If Trim(MsfgBS.get_TextMatrix(m, iTBIndexCol)) <> "" Then
                                            h2 = h2 + 1
                                        Else : Exit For
                                        End If
                                    Next
                                End If
                                'End Update main heading
                                J = 0
                                fstHeadingFound = True
                                O = h2
                                ' With DONTDELETE set and SHOWZERO not set, zero amounts are not
                                ' written, so the cell keeps any value it already had. Otherwise
                                ' both amounts are written even when they are zero.
                                If InStr(1, Trim(MSFgTrialBalAdj.get_TextMatrix(H, 21)), "#DONTDELETE$" & TrueVal & "|") > 0 And InStr(1, Trim(MSFgTrialBalAdj.get_TextMatrix(H, 21)), "#SHOWZERO$" & TrueVal & "|") = 0 Then
                                    'Do Not Overwrite Value if BG is currYr then shouw other year
                                    If iTrueDiffAmt <> 0 Then MsfgBS.set_TextMatrix(h2, iMainAmtCol, iTrueDiffAmt)
                                    If BgHistoricAmt <> 0 Then MsfgBS.set_TextMatrix(h2, iPrevAmtCol, BgHistoricAmt)
                                Else
                                    MsfgBS.set_TextMatrix(h2, iMainAmtCol, iTrueDiffAmt)
                                    'Fill Previous Year Col
                                    MsfgBS.set_TextMatrix(h2, iPrevAmtCol, BgHistoricAmt)
                                End If


                                MsfgBS.set_TextMatrix(h2, dest_col, Trim(MSFgTrialBalAdj.get_TextMatrix(H, 4)))
                                CallCheckAndAddArgumentsToBS(MSFgTrialBalAdj, MsfgBS, H, 21, h2, ArgCol)


                            Else
                                ' A child's amount goes to iAmtCol rather than the main-amount
                                ' column, and s records it as the current last child.
                                J = J + 1
                                'Do Not Overwrite Value if BG is currYr then shouw other year
                                If InStr(1, Trim(MSFgTrialBalAdj.get_TextMatrix(H, 21)), "#DONTDELETE$" & TrueVal & "|") > 0 And InStr(1, Trim(MSFgTrialBalAdj.get_TextMatrix(H, 21)), "#SHOWZERO$" & TrueVal & "|") = 0 Then
                                    If iTrueDiffAmt <> 0 Then MsfgBS.set_TextMatrix(h2, iAmtCol, iTrueDiffAmt)
                                    If BgHistoricAmt <> 0 Then MsfgBS.set_TextMatrix(h2, iPrevAmtCol, BgHistoricAmt)
                                Else
                                    MsfgBS.set_TextMatrix(h2, iAmtCol, iTrueDiffAmt)
                                    'Fill Previous Year Col
                                    MsfgBS.set_TextMatrix(h2, iPrevAmtCol, BgHistoricAmt)

                                End If


                                s = h2
                                ' The indent is two spaces per level. For example, NarrOn 2 gives
                                ' four spaces. The same indent is passed to AddNarrationBS below.
                                H3 = 0
                                iTrueSchAmt = ""
                                While H3 < NarrOn
                                    iTrueSchAmt = iTrueSchAmt & "  "
                                    H3 = H3 + 1
                                End While
                                MsfgBS.set_TextMatrix(h2, dest_col, iTrueSchAmt & Trim(MSFgTrialBalAdj.get_TextMatrix(H, 4)))

                                CallCheckAndAddArgumentsToBS(MSFgTrialBalAdj, MsfgBS, H, 21, h2, ArgCol)

                                ' The first child turns the head into a group. The head is
                                ' recoloured from the description column across to iAmtCol, tagged
                                ' ISGRP, and its previous-year cell is cleared.
                                If fstHeadingFound And J = 1 Then
                                    ' COLORING THE MAIN HEAD BACK OF THE FONT-COLOR TO BLACK cOLOR
                                    MsfgBS.Row = O : MsfgBS.Col = dest_col : MsfgBS.ColSel = iAmtCol : MsfgBS.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat : MsfgBS.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                                    MsfgBS.set_TextMatrix(O, ArgCol, MsfgBS.get_TextMatrix(O, ArgCol) & "#ISGRP$YES|")
                                    'Finished Black Colouring
                                    MsfgBS.set_TextMatrix(O, iPrevAmtCol, "")
                                End If
                            End If
                            'NARRATION OPTION IF FOUND IN THE DESCRIPTION THEN THE
                            'NARRATION ITEMS ARE NOT CHECKED ON A GO ON BASIS . THEY ARE JUST COPIED
                            AddNarrationBS(MsfgBS, getArgColVal("NARRTEXT", MSFgTrialBalAdj.get_TextMatrix(H, 21)), getArgColVal("NARROPT", MSFgTrialBalAdj.get_TextMatrix(H, 21)), h2, iTrueSchAmt, Trim(MSFgTrialBalAdj.get_TextMatrix(H, 11)), dest_col, Trim(MSFgTrialBalAdj.get_TextMatrix(H, 18)), True, False)

                            ' CheckForCurYearChild returns a row index or -1. When a row is found,
                            ' H jumps to it and the For loop resumes after it, so the rows in
                            ' between are not visited. Scheduling below runs only when no such row
                            ' was found, or for rows deeper than level 1.
                            If NarrOn = 1 Then
                                m = CheckForCurYearChild(MSFgTrialBalAdj, H, NarrOn)
                                If m <> -1 Then H = m
                            End If

                            If NarrOn <> 1 Or m = -1 Then


                                'If TB ledger contains a Schedule detail and also the ledger is
                                'marked for Scheduling then only take this iindex/head into BS/PL Schedule
                                'If not remain silent

                                If ((UCase(getArgColVal(CUSTSCH, Trim(MSFgTrialBalAdj.get_TextMatrix(H, 21)))) = "YES") Or (UCase(getArgColVal(SCHCUSTNOPRINT, Trim(MSFgTrialBalAdj.get_TextMatrix(H, 21)))) = "YES")) Then
                                    bIsAnySchShown = True
                                End If
                                ' Only rows typed "Y" in column 18 become schedules. The number is
                                ' shown bold and centred in SchCol and stored in OrgSchCol, and a
                                ' non-blank OrgSchCol makes the head-narration steps skip that
                                ' head. PL_BS_Sch returns the TB row to continue from, which
                                ' becomes H.
                                If (NarrOn = WantLevel Or bIsAnySchShown) And Trim(MSFgTrialBalAdj.get_TextMatrix(H, 18)) = "Y" Then
                                    m = CheckForCurYearChild(MSFgTrialBalAdj, H, NarrOn)
                                    If m <> -1 Then
                                        H = m
                                    Else
                                        SchOrg_Num = SchOrg_Num + 1
                                        MsfgBS.Col = SchCol : MsfgBS.Row = h2 : MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                                        MsfgBS.CellFontBold = True
                                        iTrueSchAmt = ""

                                        'Changes BS_PL_NEW_PROCESS
                                        MsfgBS.set_TextMatrix(h2, OrgSchCol, CStr(SchOrg_Num))
                                        'End Changes BS_PL_NEW_PROCESS
                                        iTrueCurAmt = Trim(MSFgTrialBalAdj.get_TextMatrix(H, 11))

                                        H = PL_BS_Sch(H, SchOrg_Num, "B/S", Target_str, iTrueDiffAmt, MainHeadAcName, BgHistoricAmt)

                                    End If
                                End If
                                ' Level-2 rows of a LESS group go through
                                ' HandleNegativeAccountInBSPL. Then s is reset to the bottom-most
                                ' MsfgBS row whose index is non-blank and has no "*", so the group
                                ' total lands below the last real row now in the grid.
                                If MainHeadAcName = "LESS" And NarrOn = 2 Then
                                    ''Added for negative acc implA-82#
                                    HandleNegativeAccountInBSPL(MsfgBS, dest_col, h2, iTrueDiffAmt, "BS", Trim(MSFgTrialBalAdj.get_TextMatrix(H, 11)))
                                    For m = MsfgBS.Rows - 1 To 0 Step -1
                                        If Trim(MsfgBS.get_TextMatrix(m, iTBIndexCol)) <> "" And InStr(1, MsfgBS.get_TextMatrix(m, iTBIndexCol), "*") = 0 Then
                                            s = m
                                            Exit For
                                        End If
                                    Next m
                                End If
                            End If
                        End If
                        TBNarr = TBNarr + 1
                    ElseIf InStr(1, Trim(MSFgTrialBalAdj.get_TextMatrix(H, 11)), CStr(ThisHeadLevel)) <> 1 Then
                        For m = h2 + 1 To MsfgBS.Rows - 1
                            If Trim(MsfgBS.get_TextMatrix(m, iTBIndexCol)) <> "" Then
                                h2 = h2 + 1
                            Else : Exit For
                            End If
                        Next

                        If fstHeadingFound And h2 <> O And J > 0 Then
                            bIdentifyPreviousTotalRow = False

                            ' ##Show total options: If present in last header then skip header and do not show totals
                            If Trim(MsfgBS.get_TextMatrix(O, iTBIndexCol)) <> "" And Trim(MsfgBS.get_TextMatrix(O, iTBIndexCol)) <> "*T" Then
                                If getArgColVal("REMOVETOTAL", MSFgTrialBalAdj.get_TextMatrix(FindIndexInTB(MSFgTrialBalAdj, MsfgBS.get_TextMatrix(O, iTBIndexCol), MsfgBS.get_TextMatrix(O, ArgCol)), 21)) = TrueVal Then
                                    bIdentifyPreviousTotalRow = True
                                End If
                            End If

                            If bIdentifyPreviousTotalRow = False Then
                                MsfgBS.set_TextMatrix(s, iMainAmtCol, MsfgBS.get_TextMatrix(O, iMainAmtCol))
                                If J > 1 Then
                                    MsfgBS.Row = s
                                    MsfgBS.Col = iMainAmtCol
                                    MsfgBS.ColSel = iMainAmtCol
                                    MsfgBS.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                                End If
                            End If

                            MsfgBS.set_TextMatrix(O, iMainAmtCol, "")
                            If bIdentifyPreviousTotalRow = False Then
                                ' With a single child, its amount is cleared because the total now
                                ' sits in the main-amount column of that same row.
                                If J = 1 Then
                                    MsfgBS.set_TextMatrix(s, iAmtCol, "")
                                End If
                                MsfgBS.set_TextMatrix(s, ArgCol, MsfgBS.get_TextMatrix(s, ArgCol) & "#TOTAL$GRP|" & "#TOTALCOLUMN$" & iAmtCol & "|")
                            End If
                        End If
                        'Update main heading
                        If fstHeadingFound = True And MsfgBS.get_TextMatrix(O, OrgSchCol) = "" Then
                            AddNarrationBS(MsfgBS, getArgColVal("NARRTEXT", MsfgBS.get_TextMatrix(O, ArgCol)), getArgColVal("NARROPT", MsfgBS.get_TextMatrix(O, ArgCol)), h2, "", Trim(MsfgBS.get_TextMatrix(O, iTBIndexCol)), dest_col, "Y", False, True)
                        End If
                        'End Update main heading
                        fstHeadingFound = False
                        Exit For
                    End If
                Next

                ' This is reached when the block ran to the last TB row or hit the "8" marker. The
                ' last group is closed the same way here. Exit For then stops the heading scan, so
                ' only the first matching heading is ever copied.
                For m = h2 + 1 To MsfgBS.Rows - 1
                    If Trim(MsfgBS.get_TextMatrix(m, iTBIndexCol)) <> "" Then
                        h2 = h2 + 1
                    Else : Exit For
                    End If
                Next

                If fstHeadingFound And h2 <> O And J > 0 Then
                    bIdentifyPreviousTotalRow = False

                    ' ##Show total options: If present in last header then skip header and do not show totals
                    If Trim(MsfgBS.get_TextMatrix(O, iTBIndexCol)) <> "" And Trim(MsfgBS.get_TextMatrix(O, iTBIndexCol)) <> "*T" Then
                        If getArgColVal("REMOVETOTAL", MSFgTrialBalAdj.get_TextMatrix(FindIndexInTB(MSFgTrialBalAdj, MsfgBS.get_TextMatrix(O, iTBIndexCol), MsfgBS.get_TextMatrix(O, ArgCol)), 21)) = TrueVal Then
                            bIdentifyPreviousTotalRow = True
                        End If
                    End If

                    If bIdentifyPreviousTotalRow = False Then
                        MsfgBS.set_TextMatrix(s, iMainAmtCol, MsfgBS.get_TextMatrix(O, iMainAmtCol))
                        If J > 1 Then
                            MsfgBS.Row = s
                            MsfgBS.Col = iMainAmtCol
                            MsfgBS.ColSel = iMainAmtCol
                            MsfgBS.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                        End If
                    End If

                    MsfgBS.set_TextMatrix(O, iMainAmtCol, "")
                    If bIdentifyPreviousTotalRow = False Then
                        If J = 1 Then
                            MsfgBS.set_TextMatrix(s, iAmtCol, "")
                        End If
                        MsfgBS.set_TextMatrix(s, ArgCol, MsfgBS.get_TextMatrix(s, ArgCol) & "#TOTAL$GRP|" & "#TOTALCOLUMN$" & iAmtCol & "|")
                    End If
                End If
                'Update main heading
                If fstHeadingFound = True And MsfgBS.get_TextMatrix(O, OrgSchCol) = "" Then
                    AddNarrationBS(MsfgBS, getArgColVal("NARRTEXT", MsfgBS.get_TextMatrix(O, ArgCol)), getArgColVal("NARROPT", MsfgBS.get_TextMatrix(O, ArgCol)), h2, "", Trim(MsfgBS.get_TextMatrix(O, iTBIndexCol)), dest_col, "Y", False, True)
                End If
                'End Update main heading
                fstHeadingFound = False
                Exit For
            End If

        Next h1
        Exit Sub
errHandle:
        ' The error is logged with the method name and the method ends, leaving MsfgBS holding
        ' whatever rows were already written.
        msglog(Err.Description & Space(10) & "BS_search_TB", False, True)
    End Sub
#End Region
End Class
