' Moves trial balance rows under groups chosen from a mapping grid, and runs the pop-up grid for
' picking a default group ledger. Several routines look rows up by name or dotted index through
' getrownum or SearchGrid_GetRowNum. Those lookups only count hits at row 8 or beyond. The dotted
' index column drives both the parent lookup when moving a row and the indentation and visibility
' of rows in the mapping grid. setPLRowNums records the profit and loss group rows in form-level
' fields, which the vertical layout relies on.
#Region "IMPORTS"
Option Strict Off
Option Explicit On

Imports System.Math
Imports ADODB
#End Region

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form


#Region "MEMEBER VARIABLES"

#End Region


    'To update the particulars in T B
    Private Sub UpdateTBForMapping_new(ByRef msfgTB As AxwingridCAERPV1.Axwingrid, ByVal Tbrow As Integer, ByRef msfgMap As AxwingridCAERPV1.Axwingrid, ByVal MapRow As Integer)
        On Error GoTo errHandler
        Dim mappingGridLedger As String
        Dim mappingGridGroup As String, TBgridGroup As String
        Dim groupnameRow As Integer
        Dim tbfoundrow As Integer
        Dim currentGroupName As String
        Dim currentGroupRow As Integer

        ' The profit and loss appropriation account cannot be a mapping target, so the pop-up is
        ' closed and the message shown depends on the layout. Nothing is moved.
        If UCase(msfgMap.get_TextMatrix(MapRow, 0)) = UCase(GetResNamePLApp()) Then
            Me.MsfgMappingRes.Visible = False

            Me.MSFgTrialBal.Focus()

            If IsTBvertical() = True Then
                MsgWelrezo("1028", "PLapprEntriesVertical", "P&L appropriation", "")
            Else
                MsgWelrezo("462", "", "", "")
            End If
            Exit Sub
        End If

        mappingGridLedger = msfgTB.get_TextMatrix(Tbrow, 18)
        mappingGridGroup = msfgMap.get_TextMatrix(MapRow, 8)
        ' A mapping entry whose name already appears in column 22 of the trial balance has already
        ' been assigned. That is rejected below with message 1029.
        groupnameRow = getrownum(msfgMap.get_TextMatrix(MapRow, 0), 22, msfgTB, 1)

        If mappingGridLedger <> mappingGridGroup Then
            MsgWelrezo("463", "", "", "")
        ElseIf groupnameRow >= 8 Then
            MsgWelrezo("1029", "AssignedValue", Trim(msfgMap.get_TextMatrix(MapRow, 7)), "")
        Else
            TBgridGroup = msfgMap.get_TextMatrix(MapRow, 9)
            ' The parent index is everything before the last dot. For example, "3.2.1" gives
            ' "3.2". An index with no dot is used as it stands.
            If InStr(1, TBgridGroup, ".") > 0 Then
                currentGroupName = Mid(TBgridGroup, 1, InStrRev(TBgridGroup, ".") - 1)
            Else
                currentGroupName = TBgridGroup
            End If

            currentGroupRow = getrownum(currentGroupName, 9, msfgMap, 1)

            ' Heading rows ("H") are found by name in column 4 of the trial balance. Other parents
            ' are found by the mapped name kept in column 22.
            If UCase(Trim(msfgMap.get_TextMatrix(currentGroupRow, 8))) <> "H" Then
                tbfoundrow = getrownum(msfgMap.get_TextMatrix(currentGroupRow, 0), 22, msfgTB, 1)
            ElseIf UCase(Trim(msfgMap.get_TextMatrix(currentGroupRow, 8))) = "H" Then
                tbfoundrow = getrownum(msfgMap.get_TextMatrix(currentGroupRow, 0), 4, msfgTB, 1)
            End If


            Dim ledName As String
            ledName = MSFgTrialBal.get_TextMatrix(Tbrow, 4)


            Dim inserdrow As Integer
            ' A result below 8 means the parent is not yet in the trial balance. A default group
            ' ledger is created for it, and its row becomes the paste target.
            If tbfoundrow < 8 Then
                tbfoundrow = createDefaultGroupLedger(msfgMap.get_TextMatrix(currentGroupRow, 0), False, False)
            End If

            If tbfoundrow >= 8 Then
                msfgTB.Row = Tbrow
                ' The row is cut first and then pasted at the parent row. The second PasteRowTB
                ' argument depends on whether the ledger flag in column 18 is "Y".
                mnucutrow_Click(True)
                msfgTB.Row = tbfoundrow
                If mappingGridLedger = "Y" Then
                    PasteRowTB(True, False, False, inserdrow, False, Nothing)
                Else
                    PasteRowTB(True, True, False, inserdrow, False, Nothing)
                End If

                ' The pasted row is tagged with the mapping name in column 22 and the column 7
                ' value in column 27. The check at the start of this routine uses column 22 to
                ' detect later duplicates.
                msfgTB.set_TextMatrix(inserdrow, 22, Trim(msfgMap.get_TextMatrix(MapRow, 0)))
                msfgTB.set_TextMatrix(inserdrow, 27, Trim(msfgMap.get_TextMatrix(MapRow, 7)))
            End If
        End If

        Me.MsfgMappingRes.Visible = False

        Me.MSFgTrialBal.Focus()

        Exit Sub
errHandler:
        msglog((Err.Description & Space(10) & "UpdateTBForMapping_new"), False, True)
    End Sub
    '
    Private Function finalAccountGridRowsHide(ByRef msfgMap As AxwingridCAERPV1.Axwingrid, ByRef particularCol_mapGrid As Integer, ByRef indexcol_mapgrid As Integer, ByRef msfgTB As AxwingridCAERPV1.Axwingrid, ByRef mapParticularsCol_TBgrid As Integer, ByVal MapGrupCol As Integer) As Boolean

        On Error GoTo errHandler
        Dim breakIndexStringOfTb As String

        Dim i As Integer, LastCol As Integer

        Dim tbfoundrow As Integer
        Dim splitinner As String
        LastCol = msfgMap.Cols
        ' Rows from 8 are hidden when their name is blank, already present in the trial balance,
        ' or a heading. Every other row stays visible, and its hidden ancestors are shown again.
        ' The result is True only if at least one row stays visible.
        For i = 8 To msfgMap.Rows - 1
            If getrownum(Trim(msfgMap.get_TextMatrix(i, particularCol_mapGrid)), mapParticularsCol_TBgrid, msfgTB, 1) >= 8 Or Trim(msfgMap.get_TextMatrix(i, particularCol_mapGrid)) = "" Then 'resname mapBalCol
                msfgMap.set_RowHeight(i, 0)
            ElseIf Trim(msfgMap.get_TextMatrix(i, MapGrupCol)) = "H" Then
                msfgMap.set_RowHeight(i, 0)
            Else
                finalAccountGridRowsHide = True

                breakIndexStringOfTb = msfgMap.get_TextMatrix(i, indexcol_mapgrid)
                msfgMap.set_RowHeight(i, rowheight)

                ' The walk climbs the dotted index one level at a time. For "2.1.4" it reveals
                ' "2.1" and then "2", and it stops at the first ancestor that is already visible.
                ' An index with no dot, such as "3", finds row i itself, which is already visible,
                ' so the loop ends at once.
                Do Until Trim(breakIndexStringOfTb) = ""
                    If InStr(1, breakIndexStringOfTb, ".") > 0 Then
                        breakIndexStringOfTb = Mid(breakIndexStringOfTb, 1, InStrRev(breakIndexStringOfTb, ".") - 1)
                    End If
                    tbfoundrow = getrownum(breakIndexStringOfTb, indexcol_mapgrid, msfgMap, 1)

                    ' A heading row met earlier in the loop was hidden. It is shown again here
                    ' only when one of its descendants stays visible.
                    If msfgMap.get_RowHeight(tbfoundrow) = 0 Then
                        msfgMap.set_RowHeight(tbfoundrow, 340)
                    Else
                        Exit Do
                    End If
                    If InStr(1, breakIndexStringOfTb, ".") > 0 Then
                    Else
                        breakIndexStringOfTb = ""
                    End If
                Loop
            End If
        Next i
        Exit Function
errHandler:
        splitinner = Err.Description & Space(10) & "finalAccountGridRowsHide"
        msglog(splitinner, False, True)
        Exit Function
    End Function

    Private Function GetResNamePLApp() As String
        On Error GoTo errHandler
        ' Returns the appropriation account name in the vertical layout, and the fixed profit and
        ' loss name otherwise.
        If IsTBvertical() = True Then
            Return PLApprEntryAccountNameInAdjEntry
        Else
            Return "Profit & Loss A/c"
        End If
        Exit Function
errHandler:
        Dim splitinner As String
        splitinner = Err.Description & Space(10) & "GetResNamePLApp"
        msglog(splitinner, False, True)
        Exit Function
    End Function

    Private Sub msfgDefaultTbt_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgDefaultTbt.DblClick
        On Error GoTo errHandler
        defaultAccountSelectEvent()
        Exit Sub
errHandler:
        msglog((Err.Description & Space(10) & "msfgDefaultTbt_DblClick"), False, True)
    End Sub

    Private Sub msfgDefaultTbt_KeyDownEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfgDefaultTbt.KeyDownEvent
        On Error GoTo errHandler
        ' The tooltip is hidden on any key. The key is then passed to the form's shared key
        ' handling.
        If lblgtooltip.Visible = True Then
            lblgtooltip.Visible = False
        End If
        FormKeyDownEvent(e.keyCode, e.shift)
        Exit Sub
errHandler:
        msglog((Err.Description & Space(10) & "msfgDefaultTbt_KeyDownEvent"), False, True)
    End Sub
    Private Sub msfgDefaultTbt_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfgDefaultTbt.KeyPressEvent

        On Error GoTo errHandler
        ' Escape closes the pop-up, and Enter selects the same way as a double click.
        If eventArgs.keyAscii = System.Windows.Forms.Keys.Escape Then
            msfgDefaultTbt.Visible = False
        ElseIf eventArgs.keyAscii = System.Windows.Forms.Keys.Return Then
            defaultAccountSelectEvent()
        End If
        Exit Sub
errHandler:
        msglog((Err.Description & Space(10) & "msfgDefaultTbt_KeyPress"), False, True)
    End Sub

    Private Sub defaultAccountSelectEvent()
        On Error GoTo errHandler
        Dim rowNumOfDfltGrpLedger As Integer
        ' If the user declines the pre-edit prompt, focus goes back to the trial balance and
        ' nothing is created.
        If AskMessageBeforeEdit(0, 6, "") = False Then
            SetBackFocus(Me.MSFgTrialBal)
            Exit Sub
        End If
        SetBackFocus(msfgDefaultTbt)

        Dim defaultTbtCurrentRow As Integer
        defaultTbtCurrentRow = msfgDefaultTbt.Row

        ' Heading rows ("H") cannot be chosen, and the pop-up stays open on them.
        If msfgDefaultTbt.get_TextMatrix(defaultTbtCurrentRow, 18) <> "H" Then
            If IsProfitLossRow(msfgDefaultTbt, msfgDefaultTbt.get_TextMatrix(defaultTbtCurrentRow, 11), defaultTbtCurrentRow, False) = True Then
                MsgWelrezo("465", "", "", "")
            Else
                rowNumOfDfltGrpLedger = createDefaultGroupLedger(msfgDefaultTbt.get_TextMatrix(msfgDefaultTbt.Row, 22), False, False)

                ' A result of -1 means the default group ledger could not be created. The pop-up
                ' is closed before the message so focus returns to the trial balance.
                If rowNumOfDfltGrpLedger = -1 Then
                    msfgDefaultTbt.Visible = False
                    Me.MSFgTrialBal.Focus()
                    MsgWelrezo("466", "", "", "")
                End If
            End If
            msfgDefaultTbt.Visible = False
        End If

        Exit Sub
errHandler:
        msglog((Err.Description & Space(10) & "defaultAccountSelectEvent"), False, True)
    End Sub
    Private Sub msfgDefaultTbt_KeyUpEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfgDefaultTbt.KeyUpEvent
        On Error GoTo errHandler
        FormKeyUpEvent(e.keyCode, e.shift)
        If e.keyCode = 0 Then Exit Sub
        Exit Sub
errHandler:
        msglog((Err.Description & Space(10) & "MSFgDefaultTbt_KeyUpEvent"), False, True)
    End Sub
    Private Sub msfgDefaultTbt_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgDefaultTbt.Leave
        On Error GoTo errHandler
        ' Leaving the pop-up always hides it, so it never stays open after focus moves away.
        msfgDefaultTbt.Visible = False
        Exit Sub
errHandler:
        msglog((Err.Description & Space(10) & "msfgDefaultTbt_LostFocus"), False, True)
    End Sub

    Private Sub appearanceMapGrid(ByRef i As Integer, ByRef msfgMap As AxwingridCAERPV1.Axwingrid, ByRef GroupCol As Integer, ByRef indexCol As Integer, ByRef resNameCol As Integer)
        On Error GoTo errHandler
        Dim e As String
        Dim strTemp As String
        ' Heading rows are set bold with a grey background across every column by repeat fill.
        ' Fill style is then reset to single so later cell formatting touches only one cell.
        If UCase(Trim(msfgMap.get_TextMatrix(i, GroupCol))) = "H" Then
            msfgMap.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
            msfgMap.Row = i
            msfgMap.RowSel = i
            msfgMap.Col = 0
            msfgMap.ColSel = msfgMap.Cols - 1
            msfgMap.CellFontBold = True
            msfgMap.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)
            msfgMap.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            msfgMap.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
        Else
            strTemp = msfgMap.get_TextMatrix(i, indexCol)
            ' The indent depth is the count of dots in the index, found by comparing lengths with
            ' and without dots. Each level beyond the first adds 4 spaces. "1.2.3" has 2 dots and
            ' gets 4 spaces, while "1.2" gets none.
            e = Len(Trim(strTemp)) - Len(Replace(Trim(strTemp), ".", ""))
            If e > 1 Then
                strTemp = Space(4 * (e - 1))
                ' The name is trimmed before the spaces are added, so calling this again for the
                ' same row does not stack indentation.
                msfgMap.set_TextMatrix(i, resNameCol, strTemp & Trim(msfgMap.get_TextMatrix(i, resNameCol)))
            End If
            msfgMap.Row = i
        End If

        Exit Sub
errHandler:
        msglog((Err.Description & Space(10) & "appearanceMapGrid"), False, True)
    End Sub

    Public Sub mnumiscsub_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnumiscsub.Click
        Dim Index As Integer = Me.mnumiscsub.GetIndex(eventSender)
        On Error GoTo errHandler

        ' The menu item is identified by its tag. "CREATEBILLS" is forwarded to the matching item
        ' on the main form.
        Select Case mnumiscsub(Index).Tag
            Case "CREATEBILLS"
                frmmain.mnuMiscSub_Click(frmmain.mnumiscsub(menu_index(frmmain.mnumiscsub, "CREATEBILLS")), New System.EventArgs())
        End Select

        Exit Sub
errHandler:
        msglog((Err.Description & Space(10) & "mnuMiscSub_Click"), False, True)
    End Sub

    Public Function setPLRowNums(Optional ByVal ChkRow As Integer = -1) As Boolean
        On Error GoTo errHandler
        Dim PLgrpLen As String, i As Integer
        ' PLGroupRow is cleared on every call, so it stays -1 in the horizontal layout or when no
        ' appropriation row exists.
        PLGroupRow = -1

        If IsTBvertical() = True Then
            'profit & loss a/c
            PLGroupRow = SearchGrid_GetRowNum(MSFgTrialBal, 22, PLApprEntryAccountNameInAdjEntry, 8, MSFgTrialBal.Rows - 1)
            PLOpenBalRow = SearchGrid_GetRowNum(MSFgTrialBal, 22, "Profit & Loss A/c", 8, MSFgTrialBal.Rows - 1)
            If PLGroupRow <> -1 Then
                ' Child rows are those whose index begins with the group index plus a dot. With
                ' "5", rows "5.1" to "5.4" match, "50.1" does not, and the scan stops at the first
                ' row that does not match.
                PLgrpLen = Trim(MSFgTrialBal.get_TextMatrix(PLGroupRow, 11)) & "."
                For i = PLGroupRow + 1 To MSFgTrialBal.Rows - 1
                    If InStr(1, Trim(MSFgTrialBal.get_TextMatrix(i, 11)), PLgrpLen) = 1 Then
                        PLGroupEndRow = i
                    Else
                        Exit For
                    End If
                Next
                '
                If ChkRow <> -1 Then
                    ' With a row to check, the result is True only when that row lies inside the
                    ' group range and is not the opening-balance row, and only if that row exists.
                    ' PLGroupRow is then reset, so a check call leaves it at -1.
                    If ChkRow >= PLGroupRow Then
                        If ChkRow <= PLGroupEndRow Then
                            If ChkRow <> PLOpenBalRow And PLOpenBalRow <> -1 Then
                                setPLRowNums = True
                            End If
                        End If
                    End If
                    PLGroupRow = -1
                End If
            End If
        End If


        Exit Function
errHandler:
        PLgrpLen = Err.Description & Space(10) & "setPLRowNums"
        msglog(PLgrpLen, False, True)
        Exit Function
    End Function

End Class
