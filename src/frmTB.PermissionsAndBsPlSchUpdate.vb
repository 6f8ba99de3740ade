' Part of the trial balance form, covering five jobs: the edit menu's sort caption, row permission
' checks, cursor placement in adjustment entries, saving state on close, and schedule numbers in
' the balance sheet and P&L grids. Schedule numbers can be set by hand or automatically.
' TextLostFocus hands a typed number to UpdateBSPLSch, which may rewrite it, and then stores it
' through SaveSchToTB. SchBSPLReNumber fills blank schedule cells by calling UpdateBSPLSch with
' rising numbers until one is accepted. UpdateBSPLSch does not take a row or column argument; it
' reads the edited cell from CurRowBs/CurColBs or CurRowPL/CurColPL, so callers must set those
' first.
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region "Sort menu item"
    ''' <summary>
    ''' Sets the caption of the edit menu's SORT item for the trial balance grid's current row.
    ''' </summary>
    Public Sub mnuedit_Click_event()
        On Error GoTo ErrHandler
        'Settings sort menu items
        If Me.MSFgTrialBal.TextMatrix(Me.MSFgTrialBal.Row, 18) = "" Or Not (IsNormalIndex(Me.MSFgTrialBal.TextMatrix(Me.MSFgTrialBal.Row, 11))) Then
            ' When column 18 is blank or column 11 does not pass IsNormalIndex, the caption falls
            ' back to the plain "S&ort" text; the & marks the access key.
            mnuTbEditArray(menu_index(mnuTbEditArray, "SORT")).Text = "S&ort"
        Else
            ' Otherwise parent_for_sort builds the caption from the row's index text in column 11
            ' and the row number.
            mnuTbEditArray(menu_index(mnuTbEditArray, "SORT")).Text = parent_for_sort(Me.MSFgTrialBal.TextMatrix(Me.MSFgTrialBal.Row, 11), Me.MSFgTrialBal.Row)
        End If

        Exit Sub

' On any error the message is logged with the procedure name and the caption keeps whatever text
' it had before.
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuedit_Click_event", False, True)
    End Sub
#End Region
    ''' <summary>
    ''' Answers whether the operation named in TempCondition is allowed on row TempRow. The answer
    ''' comes from the argument string in that row's column 21, with one exception for stock rows
    ''' when a cut is refused. Matching of the condition name ignores case.
    ''' </summary>
    Private Function TrialBalPermission(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef TempCondition As String, ByVal TempRow As Integer, ByVal TempCol As Integer, Optional ByRef DeleteFlg As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim OpStkRow As String
        Dim ClStkRow As String
        Dim OpStkManRow As String
        Dim ClStkManAcRow As String

        Dim ColumnTypeValue As String

        ' Column 21 holds the row's argument string, and getArgColVal reads named values such as
        ' ALLOWCUT or ISEDITABLE from it.
        ColumnTypeValue = msfgMain.TextMatrix(TempRow, 21)

        ' The result starts as True. Only ALLOWCUT=NO without a stock exception, ISEDITABLE=NO, or
        ' an unknown condition turn it False.
        TrialBalPermission = True
        OpStkRow = ""
        ClStkRow = ""
        OpStkManRow = ""
        ClStkManAcRow = ""
        Select Case UCase(TempCondition)
            'para contains word TempCondition and returns the value for TempCondition
            Case "ALLOWCUT"
                '****************************************
                '-201 : Allow cut
                '****************************************
                If getArgColVal("ALLOWCUT", ColumnTypeValue) = "NO" Then
                    TrialBalPermission = False
                End If
                '****************************************
                '-203 : Visible
                '       (No need for this part since no condition uses this type of checking)
                '****************************************

                If TrialBalPermission = False Then
                    ' The stock exception applies only in the horizontal TB layout; in the
                    ' vertical layout a refused cut stays refused.
                    If IsTBvertical() = False Then
                        '****************************************
                        '-211 : Canye
                        '-204 : Require drop - TB
                        '-207 : consolidate - tb
                        '-208 : Carry forward - TB
                        '-202 : Allow deletion
                        '       logic for canye, require drop and Consoliadte, carryforward, allowdeletion 
                        '       ,for TB is the same as CT - so no need of code for these cases
                        '       logic for Condition : Semi-Canye ,in TB is not reuired, so no need to code 
                        '****************************************
                        For i = 8 To msfgMain.Rows - 1
                            ' Scans data rows from row 8 and compares column 19, trimmed and
                            ' ignoring case, with the four stock resource names. Each match
                            ' overwrites the earlier one, so the last matching row's column 11
                            ' index, with "." appended, is the one kept.
                            If UCase(Trim(msfgMain.TextMatrix(i, 19))) = UCase(Trim(sOpStkresName)) Then
                                OpStkRow = Trim(msfgMain.TextMatrix(i, 11)) & "."
                            ElseIf UCase(Trim(msfgMain.TextMatrix(i, 19))) = UCase(Trim(sClStkResName)) Then
                                ClStkRow = Trim(msfgMain.TextMatrix(i, 11)) & "."
                            ElseIf UCase(Trim(msfgMain.TextMatrix(i, 19))) = UCase(Trim(sOpStkManuACresName)) Then
                                OpStkManRow = Trim(msfgMain.TextMatrix(i, 11)) & "."
                            ElseIf UCase(Trim(msfgMain.TextMatrix(i, 19))) = UCase(Trim(sClStkManuACResName)) Then
                                ClStkManAcRow = Trim(msfgMain.TextMatrix(i, 11)) & "."
                            End If
                        Next

                        ' The trailing "." on both sides makes this a whole-level prefix test.
                        ' With a stock index of "3.2", the rows "3.2" and "3.2.1" match because
                        ' "3.2." starts "3.2.1.", but "3.20" does not. A match re-allows the cut
                        ' for the stock row and everything under it.
                        If OpStkRow <> "" And InStr(1, Trim(msfgMain.TextMatrix(TempRow, 11)) & ".", OpStkRow, vbBinaryCompare) = 1 Then
                            TrialBalPermission = True
                            Exit Function
                        End If
                        If ClStkRow <> "" And InStr(1, Trim(msfgMain.TextMatrix(TempRow, 11)) & ".", ClStkRow, vbBinaryCompare) = 1 Then
                            TrialBalPermission = True
                            Exit Function
                        End If
                        If OpStkManRow <> "" And InStr(1, Trim(msfgMain.TextMatrix(TempRow, 11)) & ".", OpStkManRow, vbBinaryCompare) = 1 Then
                            TrialBalPermission = True
                            Exit Function
                        End If
                        If ClStkManAcRow <> "" And InStr(1, Trim(msfgMain.TextMatrix(TempRow, 11)) & ".", ClStkManAcRow, vbBinaryCompare) = 1 Then
                            TrialBalPermission = True
                            Exit Function
                        End If

                    End If
                End If
            Case "ISEDITABLE"
                '****************************************
                '-205 : Is Editable
                '       checking whether the row is allowed editing (ISEDITABLE in the TYPECOL for any row means
                '        the row cannot be edited so return FALSE
                '****************************************
                If getArgColVal("ISEDITABLE", ColumnTypeValue) = "NO" Then
                    TrialBalPermission = False : Exit Function
                End If
            ' Any condition other than ALLOWCUT or ISEDITABLE is refused.
            Case Else
                TrialBalPermission = False : Exit Function
        End Select

        Exit Function

' If an error occurs after the default is set, the function returns whatever value the result held
' at that moment.
ErrHandler:
        msglog(Err.Description & Space(10) & "TrialBalPermission", False, True)
    End Function

    ''' <summary>
    ''' Moves TempRow, which is passed ByRef, to the blank line of the same voucher that should
    ''' receive the typed amount. Contiguous rows marked "E" in column 9 with the same number in
    ''' column 8 form one voucher.
    ''' </summary>
    Private Sub AdjustEntryEmptyVochRow(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef TempVNo As String, ByRef TempRow As Integer, ByVal TempCol As Integer)
        On Error GoTo ErrHandler

        'this proc guides the user in the usual convention of an Accountant
        'i.e. user may put cursor on the 2nd line of a voucher and may type the entries
        'but in fact the 1st is the line actually required for entering the Debit particulars
        'this proc corrects so that the cursor goes to the required line
        'or during Navigation the matching Empty VochNo line
        'this accounts for combining of forward and backward searches

        Dim i As Integer
        Dim DecimalAttachPos As Short
        Dim flg As Boolean

        ' Only columns 4 and 6 are adjusted, and only when the voucher number contains a dot.
        If TempCol = 4 Or TempCol = 6 Then
            If InStr(1, TempVNo, ".") > 0 Then
                ' Val reads the number, and storing it in a Short rounds it. For example, "12.1"
                ' gives 12, which is then compared with column 8 of each row, converted the same
                ' way.
                DecimalAttachPos = Val(TempVNo)
                ' Walks upward through the voucher block and stops at the first row that is not
                ' "E" or belongs to another number. It keeps going after a hit, so TempRow ends on
                ' the topmost blank cell of the block above the cursor.
                For i = TempRow To 8 Step -1
                    If msfgMain.TextMatrix(i, 9) = "E" And DecimalAttachPos = CShort(Val(msfgMain.TextMatrix(i, 8))) Then
                        If Trim(msfgMain.TextMatrix(i, TempCol)) = "" Then
                            TempRow = i
                            flg = True
                        End If
                    Else
                        Exit For
                    End If
                Next i
                ' The downward search runs only if nothing blank was found above, and it stops at
                ' the first blank cell in the block. If neither search finds one, TempRow stays
                ' unchanged.
                If flg = False Then
                    For i = TempRow To msfgMain.Rows - 1
                        If msfgMain.TextMatrix(i, 9) = "E" And DecimalAttachPos = CShort(Val(msfgMain.TextMatrix(i, 8))) Then
                            If Trim(msfgMain.TextMatrix(i, TempCol)) = "" Then
                                TempRow = i : Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next i
                End If
            End If
        End If

        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "AdjustEntryEmptyVochRow", False, True)
    End Sub
#Region "Save Current TB Details"
    ''' <summary>
    ''' Runs the close sequence in this order: optionally clear a main-form cell, let the
    ''' adjustment-entry frame refuse the close, save the trial balance and tree path, reset the
    ''' active-form globals, close frmTBMap, then hide the form and run the unlock step.
    ''' </summary>
    Private Sub frmTB_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        On Error GoTo ErrHandler
        Dim TotalRowInTemp As Integer

        UnloadProcess = 1
        ITR_To_TB = 0

        'If Stock is open & after moving to In/Out stock screen if Cancel button is clicked the stock value was present in the 
        '7th column of Opening stock in TB. This was wrong as Opening stock is not editable. And hence this value should be removed
        'from the TB.

        TotalRowInTemp = Me.FindTotalRowInTB(Me.MSFgTrialBal)

        ' FindTotalRowInTB returns -1 when there is no total row. When the total row's columns 8
        ' and 9 are both blank, the value held in frmmain.msfg1 at row 5, column 12 is cleared.
        If TotalRowInTemp <> -1 Then
            If Trim(Me.MSFgTrialBal.TextMatrix(TotalRowInTemp, 8)) = "" And _
               Trim(Me.MSFgTrialBal.TextMatrix(TotalRowInTemp, 9)) = "" Then
                frmmain.msfg1.TextMatrix(5, 12) = ""
            End If
        End If

        ' If the adjustment-entry frame is open and cmdadjclose_Click_Event(True) returns False,
        ' the close is cancelled before anything is saved.
        If Me.fraAdjEntry.Visible = True Then
            If Me.cmdadjclose_Click_Event(True) = False Then
                Cancel = True
                eventArgs.Cancel = Cancel
                Exit Sub
            End If
        End If
        ' Cancel still holds the value the event arrived with, so a close that reaches this point
        ' is not cancelled here.
        eventArgs.Cancel = Cancel

        Call Me.SaveTrialBal(0)

        'SAVE THE MRU TREE NODE VALUE BEFORE FORM UNLOADED IN registry
        Call SaveTlyPath()
        ' The MDI caption and column count are reset only when this form is the one recorded as
        ' active.
        If CurActiveForm = "FRMTB" Then
            CurActiveForm = ""
            MDIItax.Text = MainCaption
            totalsubwindowcolumns = 5
        End If


        ' AvoidfrmActivated is raised around Select so frmTBMap's activation handling is skipped,
        ' and lowered again before that form is closed.
        If IsFormLoaded("frmTBMap", "") Then
            'to avoid form activated when it is activated explicitly 
            AvoidfrmActivated = 1
            If frmTBMap.IsHandleCreated = False Then
                frmTBMap.Select()
            End If
            AvoidfrmActivated = 0
            frmTBMap.Close()
        End If
        Me.Visible = False
        ' ProcessAfterUnlocking(False) runs only when UnlockedTheForm is set, after the form is
        ' hidden.
        If UnlockedTheForm Then
            ProcessAfterUnlocking(False)
        End If
        eventArgs.Cancel = Cancel
        Exit Sub
' Errors are logged under the label "FormTB_QueryUnload", and the close goes ahead with the Cancel
' value held at that point.
ErrHandler:
        msglog(Err.Description & Space(10) & "FormTB_QueryUnload", False, True)
        eventArgs.Cancel = Cancel
    End Sub

#End Region
    ''' <summary>
    ''' Hides the narration on the adjustment-entry grid through HideNarration.
    ''' </summary>
    Private Sub cmdhideNarration_Click()
        On Error GoTo ErrHandler
        Call HideNarration(MsfgAdjEntry, False, True)
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "cmdhideNarration_Click", False, True)
    End Sub
    ''' <summary>
    ''' Runs BSPLRoundOff on the given grid with the module-level RoundOffToRs flag temporarily set
    ''' to FlagRoundOff. The previous flag value is put back afterwards.
    ''' </summary>
    Private Sub TBGridDecOrRoundOff(ByRef MsfgTBRoundOff As AxwingridCAERPV1.Axwingrid, Optional ByRef FlagRoundOff As Boolean = True, Optional ByRef PrevYearFlag As Boolean = False)
        On Error GoTo ErrHandler
        Dim OriginalFlag As Boolean
        OriginalFlag = RoundOffToRs
        RoundOffToRs = FlagRoundOff   'This flag is taken as the module level variable which is used in the function DecimalRoundOff
        'if both TB grid & adj. entry contain data & if we click F9 during narration the narration is seen to add 
        'in grid of balance sheet instead of being added by adding a temp column. further as the gird is deleted in press
        msfgroundoff.Rows = 0
        msfgroundoff.Cols = 2
        ' msfgroundoff is emptied to zero rows and two columns just before BSPLRoundOff, so each
        ' call starts with a fresh work grid.
        BSPLRoundOff(MsfgTBRoundOff, PrevYearFlag)
        RoundOffToRs = OriginalFlag
        Exit Sub

ErrHandler:
        Call msglog(Err.Description & Space(10) & "TBGridDecOrRoundOff", False, True)
    End Sub


    ''' <summary>
    ''' Applies the schedule number SchNew to the cell at the current BS or P&amp;L cursor and to
    ''' the matching row of MsfgSch. SchNew is ByRef and comes back holding the value actually
    ''' written. It returns False only when SchNew is already taken; otherwise it returns True.
    ''' </summary>
    Private Function UpdateBSPLSch(ByRef MsfgCurr As AxwingridCAERPV1.Axwingrid, ByRef SchNew As String, ByRef SchType As String, Optional ByRef OverWrite As Boolean = False, Optional ByRef SchClash As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim j As Integer
        Dim SchOrgTB As String
        Dim SchRow As Integer
        Dim SchColTB As Integer
        Dim SchColSch As Integer
        Dim SchOrgNumColTB As Integer
        Dim SchOrgNumColSch As Integer
        Dim RowNumBS As Integer
        Dim ColNumBS As Integer
        Dim SchLen As String
        Dim AlphaNum As Boolean


        SchLen = ""
        SchRow = -1
        UpdateBSPLSch = False

        ' Picks the schedule, origin-number and cursor columns for the sheet. A SchType other than
        ' "P&L" or "B/S" leaves all of them at zero.
        If SchType = "P&L" Then
            SchColTB = PLSchCol1 : SchColSch = PLSchCol2 : SchOrgNumColTB = PLOrgSchCol1 : SchOrgNumColSch = PLOrgSchCol2 : RowNumBS = CurRowPL : ColNumBS = CurColPL
        ElseIf SchType = "B/S" Then
            SchColTB = BSSchCol1 : SchColSch = BSSchCol2 : SchOrgNumColTB = BSOrgSchCol1 : SchOrgNumColSch = BSOrgSchCol2 : RowNumBS = CurRowBs : ColNumBS = CurColBs
        End If

        ' AlphaNum decides whether the same number may be reused across B/S and P&L. It is True
        ' for the ALPHANUMERIC style, or when the separate BS/PL option is YES, and False when
        ' that option is NO. The vertical layout reads its own pair of options.
        If Not (IsTBvertical()) Then
            If UCase(GetOptionsGridValue(OptGrdSchNumStyle)) <> "ALPHANUMERIC" Then ' "No Alphabet."
                Select Case UCase(GetOptionsGridValue(OptGrdSchSepBSPL))
                    Case "NO"
                        AlphaNum = False
                    Case "YES"
                        AlphaNum = True
                End Select
            Else
                AlphaNum = True
            End If
        Else
            If UCase(GetOptionsGridValue(OptGrdVerticalSchNumStyle)) <> "ALPHANUMERIC" Then ' "No Alphabet."
                Select Case UCase(GetOptionsGridValue(OptGrdVerticalSchSepBSPL))
                    Case "NO"
                        AlphaNum = False
                    Case "YES"
                        AlphaNum = True
                End Select
            Else
                AlphaNum = True
            End If
        End If

        SchOrgTB = Trim(MsfgCurr.TextMatrix(RowNumBS, ColNumBS))
        SchType = UCase(Trim(SchType))
        ' The origin number, SchLen, comes from the origin column paired with whichever schedule
        ' column the cursor is in. Any other column leaves it "", which then matches only
        ' schedules with an empty origin number.
        If ColNumBS = SchColTB Then
            SchLen = Trim(MsfgCurr.TextMatrix(RowNumBS, SchOrgNumColTB))
        ElseIf ColNumBS = SchColSch Then
            SchLen = Trim(MsfgCurr.TextMatrix(RowNumBS, SchOrgNumColSch))
        End If

        If SchNew <> "" And SchNew <> "*" Then
            ' MsfgSch data starts at row 2. Each row is checked for a number clash and also
            ' remembered if its origin number and type match the edited cell.
            For i = 2 To MsfgSch.Rows - 1
                If Trim(MsfgSch.TextMatrix(i, SchNumCol)) = SchNew And Not (OverWrite) Then
                    ' And binds tighter than Or, so this reads (same type And AlphaNum) Or Not
                    ' AlphaNum. With AlphaNum False, a number used by either sheet counts as
                    ' taken.
                    If UCase(Trim(MsfgSch.TextMatrix(i, SchTypeCol))) = SchType And AlphaNum = True Or AlphaNum = False Then
                        ' The warning appears only when the row using that number is not this
                        ' cell's own schedule, and never during automatic numbering (SchClash).
                        ' The typed value is then replaced by the cell's original text.
                        If getArgColVal(SCHORGNUM, Trim(MsfgSch.TextMatrix(i, SchOrgNumCol))) <> SchLen Or UCase(Trim(MsfgSch.TextMatrix(i, SchTypeCol))) <> SchType Then
                            If Not (SchClash) Then
                                MsgWelrezo("390", "SchNew", SchNew, "")
                                SchNew = SchOrgTB
                            End If
                        End If
                        ' The function leaves here with False whenever the number is found, even
                        ' if it belongs to this same schedule. SchBSPLReNumber reads that False as
                        ' "try the next number".
                        Exit Function
                    End If
                End If
                ' Keeps updating SchRow, so the last matching schedule row wins. If a row before
                ' it failed the clash test, the function has already exited.
                If getArgColVal(SCHORGNUM, Trim(MsfgSch.TextMatrix(i, SchOrgNumCol))) = SchLen And UCase(Trim(MsfgSch.TextMatrix(i, SchTypeCol))) = SchType Then
                    SchRow = i
                End If
            Next i
        Else
            i = 2
        End If

        ' For "" or "*" the first loop was skipped and i is 2, so this search finds the first
        ' matching row. After a full first loop, i is past the last row and this search does
        ' nothing.
        If SchRow = -1 Then
            For j = i To MsfgSch.Rows - 1
                If getArgColVal(SCHORGNUM, Trim(MsfgSch.TextMatrix(j, SchOrgNumCol))) = SchLen And UCase(Trim(MsfgSch.TextMatrix(j, SchTypeCol))) = SchType Then
                    SchRow = j : Exit For
                End If
            Next j
        End If
        ' True also when no schedule row has this origin number, so the renumbering loop of
        ' SchBSPLReNumber moves on instead of trying numbers without end.
        UpdateBSPLSch = True
        If SchRow = -1 Then
            Exit Function
        End If

        ' An empty entry asks (message 391) whether to mark the schedule "*". "*" asks with
        ' message 392, except during automatic numbering, where "*" is kept without asking.
        ' Declining restores the original text.
        If SchNew = "" Then
            '   There is no schedule with the no. in  "SchNew"
            If MsgWelrezo("391", "", "", "") = MsgBoxResult.Yes Then
                SchNew = "*"
            Else
                SchNew = SchOrgTB
            End If
        ElseIf SchNew = "*" Then
            If Not (SchClash) Then
                If MsgWelrezo("392", "", "", "") = MsgBoxResult.Yes Then
                    SchNew = "*"
                Else
                    SchNew = SchOrgTB
                End If
            End If
        End If

        ' The same value goes to both the schedule grid and the edited grid cell, keeping the two
        ' in step.
        MsfgSch.TextMatrix(SchRow, SchNumCol) = SchNew
        MsfgCurr.TextMatrix(RowNumBS, ColNumBS) = SchNew

        Exit Function

ErrHandler:
        msglog(Err.Description & Space(10) & "UpdateBSPLSch", False, True)
    End Function

    ''' <summary>
    ''' Commits the floating textbox txtBSPL when it loses focus. In a merged heading row it
    ''' rewrites the heading text; in a schedule-number column it validates the number and stores it
    ''' back to the trial balance.
    ''' </summary>
    Private Sub TextLostFocus(ByRef MsfgCurr As AxwingridCAERPV1.Axwingrid, ByRef SchType As String)
        On Error GoTo ErrHandler

        Dim OldValue As String
        Dim EnterValue As String
        Dim RowNumBS As Integer
        Dim ColNumBS As Integer
        Dim TempRow As Integer
        Dim TempCol As Integer
        Dim Temp As String
        Dim UpdateSch As Boolean
        Dim ExitbackupForText As Boolean
        Dim SchColSch1 As Integer
        Dim SchColSch2 As Integer
        Dim ColTolmove1 As Integer
        Dim ColTolmove2 As Integer
        Temp = ""
        TempRow = MsfgCurr.Row
        If SchType = "P&L" Then
            RowNumBS = CurRowPL : ColNumBS = CurColPL : SchColSch1 = PLSchCol1 : SchColSch2 = PLSchCol2 : ColTolmove1 = PLTBIndexCol1 : ColTolmove2 = PLTBIndexCol2
        ElseIf SchType = "B/S" Then
            RowNumBS = CurRowBs : ColNumBS = CurColBs : SchColSch1 = BSSchCol1 : SchColSch2 = BSSchCol2 : ColTolmove1 = BSTBIndexCol1 : ColTolmove2 = BSTBIndexCol2
        End If
        ' ExitRowColChange is raised while Row and Col are moved for formatting, and restored at
        ' the end, so row/column change handling is held off meanwhile.
        ExitbackupForText = ExitRowColChange
        ExitRowColChange = True
        ' Merged cells display as one only while their texts are equal. Neighbours right and left
        ' that show the same text as the edited cell get the new text too. The edited cell itself
        ' is written only afterwards, so both loops compare against the old text.
        If MsfgCurr.get_MergeRow(RowNumBS) = True Then
            For TempCol = ColNumBS + 1 To MsfgCurr.Cols - 1
                If MsfgCurr.TextMatrix(RowNumBS, TempCol) = MsfgCurr.TextMatrix(RowNumBS, ColNumBS) Then
                    MsfgCurr.TextMatrix(RowNumBS, TempCol) = txtBSPL.Text
                    MsfgCurr.Row = RowNumBS
                    MsfgCurr.Col = TempCol
                    MsfgCurr.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                Else
                    Exit For
                End If
            Next TempCol
            For TempCol = ColNumBS - 1 To 0 Step -1
                If MsfgCurr.TextMatrix(RowNumBS, TempCol) = MsfgCurr.TextMatrix(RowNumBS, ColNumBS) Then
                    MsfgCurr.TextMatrix(RowNumBS, TempCol) = txtBSPL.Text
                    MsfgCurr.Row = RowNumBS
                    MsfgCurr.Col = TempCol
                    MsfgCurr.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
                Else
                    Exit For
                End If
            Next TempCol
            MsfgCurr.MergeCells = wingridCAERPV1.FlexMergeCellsConstants.flexMergeRestrictRows
            MsfgCurr.TextMatrix(RowNumBS, ColNumBS) = txtBSPL.Text
            txtBSPL.Visible = False
            MsfgCurr.set_MergeRow(RowNumBS, True)
            ' With FillStyle set to repeat and the selection covering the whole row, the bold and
            ' colour settings apply to every cell of the heading row.
            MsfgCurr.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
            MsfgCurr.Row = RowNumBS
            MsfgCurr.RowSel = RowNumBS
            MsfgCurr.Col = 0
            MsfgCurr.ColSel = MsfgCurr.Cols - 1
            MsfgCurr.CellFontBold = True
            MsfgCurr.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        ElseIf (ColNumBS = SchColSch1 Or ColNumBS = SchColSch2) Then
            If txtBSPL.Visible Then
                EnterValue = Trim(txtBSPL.Text)
                OldValue = Trim(MsfgCurr.TextMatrix(RowNumBS, ColNumBS))
                ' EnterValue is passed ByRef, so after this call it may hold the original text or
                ' "*" instead of what was typed.
                UpdateBSPLSch(MsfgCurr, EnterValue, SchType, False, False)
                ' The trial balance is updated only when the final value differs from the cell's
                ' old text. The TB index for the lookup comes from the index column paired with
                ' the edited schedule column.
                If EnterValue <> OldValue Then
                    If ColNumBS = SchColSch1 Then
                        Temp = UCase(Trim(MsfgCurr.TextMatrix(RowNumBS, ColTolmove1)))
                    ElseIf ColNumBS = SchColSch2 Then
                        Temp = UCase(Trim(MsfgCurr.TextMatrix(RowNumBS, ColTolmove2)))
                    End If
                    SaveSchToTB(Temp, EnterValue)
                    UpdateSch = True
                End If
                txtBSPL.Visible = False : txtBSPL.Text = ""
            End If
        End If
        ' Only the grid row is restored; the column is left where it is.
        MsfgCurr.Row = TempRow
        ExitRowColChange = ExitbackupForText

        ' After a schedule change, whichever of the P&L or B/S grids is visible is hidden and
        ' rebuilt, but only when IdentifySheet is 1 or 2.
        If UpdateSch Then
            If IdentifySheet = 1 Or IdentifySheet = 2 Then
                If MsfgPL.Visible Then
                    MsfgPL.Visible = False
                    PreparePL(False, False)
                ElseIf MsfgBS.Visible Then
                    MsfgBS.Visible = False
                    PrepareBS(False, False)
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "TextLostFocus", False, True)
    End Sub

    ''' <summary>
    ''' Gives every row that has an origin number but a blank schedule cell the next free number.
    ''' Rows are scanned from HeadingRow. Sch_num is ByRef, so counting carries across both column
    ''' passes and on to the caller.
    ''' </summary>
    Private Sub SchBSPLReNumber(ByRef MsfgCurr As AxwingridCAERPV1.Axwingrid, ByRef Sch_num As Integer, ByRef StrType As String, ByVal HeadingRow As Integer)

        On Error GoTo errhand

        Dim TempRef As Integer
        Dim Temp As String
        Dim SchCol As Integer
        Dim SchOrgNumCol As Integer
        Dim TempSRet As Boolean
        Dim SchType As String
        Dim RowNum As Integer
        Dim StrRightShow As Boolean

        SchType = ""
        StrRightShow = True

        'adding following lines to pick the schedile number style coupled with tb/tb vertical
        If IsTBvertical = False Then
            Temp = GetOptionsGridValue(OptGrdSchNumStyle)
            Temp = UCase(Temp)
        Else
            Temp = GetOptionsGridValue(OptGrdVerticalSchNumStyle)
            Temp = UCase(Temp)
        End If

        ' Any style except ALPHABETIC uses digits. ALPHABETIC turns the counter into text through
        ' GetExcelColNum.
        Select Case Temp
            Case "ALPHABETIC" : StrRightShow = False
        End Select

        ' The ALPHANUMERIC style prefixes "B" or "P" to the digits. For example, Sch_num 7 on the
        ' balance sheet gives "B7".
        If Temp = "ALPHANUMERIC" Then
            If StrType = "B/S" Then
                SchType = "B"
            ElseIf StrType = "P&L" Then
                SchType = "P"
            End If
        End If

        ' The two schedule columns are filled in a set order: for P&L the second column comes
        ' first, for B/S the first.
        For TempRef = 1 To 2
            If TempRef = 1 Then
                If StrType = "P&L" Then
                    SchOrgNumCol = PLOrgSchCol2 : SchCol = PLSchCol2
                ElseIf StrType = "B/S" Then
                    SchOrgNumCol = BSOrgSchCol1 : SchCol = BSSchCol1
                End If
            ElseIf TempRef = 2 Then
                If StrType = "P&L" Then
                    SchOrgNumCol = PLOrgSchCol1 : SchCol = PLSchCol1
                ElseIf StrType = "B/S" Then
                    SchOrgNumCol = BSOrgSchCol2 : SchCol = BSSchCol2
                End If
            End If

            For RowNum = HeadingRow To MsfgCurr.Rows - 1
                If Trim(MsfgCurr.TextMatrix(RowNum, SchOrgNumCol)) <> "" Then
                    If Trim(MsfgCurr.TextMatrix(RowNum, SchCol)) = "" Then
                        TempSRet = False
                        Do While TempSRet = False
                            ' Keeps incrementing until UpdateBSPLSch accepts a number. For
                            ' example, starting from 4, if "5" is already used then "6" is tried
                            ' next.
                            Sch_num = Sch_num + 1

                            If StrRightShow Then
                                Temp = SchType & CStr(Sch_num)
                            Else
                                Temp = ""
                                GetExcelColNum(Sch_num, Temp)
                            End If

                            ' UpdateBSPLSch takes its target cell from these cursor globals, so
                            ' they must point at the blank cell before each call.
                            If StrType = "B/S" Then
                                CurRowBs = RowNum
                                CurColBs = SchCol
                            ElseIf StrType = "P&L" Then
                                CurRowPL = RowNum
                                CurColPL = SchCol
                            End If

                            ' SchClash True suppresses the clash and "*" messages, so automatic
                            ' numbering runs without prompting.
                            TempSRet = UpdateBSPLSch(MsfgCurr, Temp, StrType, False, True)
                        Loop
                    End If
                End If
            Next RowNum
        Next TempRef

        Exit Sub
errhand:
        Call msglog(Err.Description & Space(10) & "SchBSPLReNumber", False, True)
    End Sub
End Class
