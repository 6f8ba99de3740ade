' Marks trial-balance rows in MSFgTrialBal whose links are missing and clears amounts on schedule
' rows that stand alone at their depth. It also copies reserved names from MsfgMappingRes into
' trial-balance rows and routes menu and mouse events. The link state is stored as a
' "#linkcolor$value|" tag in column 21. colorUnlinked_event works out a row range and passes it to
' the recursive ColorCellIfNotLinked, which tags each row through writeCellColor_link. The walk
' moves the grid's Row and Col and turns Redraw off, so colorUnlinked_event saves these values and
' ExitRowColChange first and restores them afterwards. Scans start at row 8 and stop at the first
' row whose column 11 fails IsNormalIndex.
Option Strict Off
Option Explicit On

Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

    Private Sub mnuInsertDefMapAccounts_Click()
        On Error GoTo LabelErr

        Dim i As Integer
        Dim Caption As String = "417"
        Dim Message As String = ""
        ' Nothing below runs unless the prompt returns vbYes.
        Dim response As Integer = MsgWelrezo(Caption, Message, "", "")
        If response = vbYes Then

            ' If the show/hide menu entry currently reads HidePYStr, its own click handler is
            ' called to toggle it before any rows are touched.
            If mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text = HidePYStr Then
                mnuShowhideOldCol_Click()
            End If

            ' Rows are scanned from 8 downward and the loop ends at the first row whose column 11
            ' is not a normal index, so later rows are never reached.
            For i = 8 To MSFgTrialBal.Rows - 1
                If IsNormalIndex(Trim(MSFgTrialBal.TextMatrix(i, 11))) Then
                    ' Only rows with column 22 filled and column 19 blank are passed to
                    ' delete_put_Final_ac_links. MapReservedName then runs once, after the loop.
                    If Trim(MSFgTrialBal.TextMatrix(i, 22)) <> "" And Trim(MSFgTrialBal.TextMatrix(i, 19)) = "" Then
                        delete_put_Final_ac_links(i, True, 0)
                    End If
                Else
                    Exit For
                End If
            Next
            MapReservedName(True)
        End If

        Exit Sub
LabelErr:
        Dim ErrorCaption As String = Err.Description & Space(10) & "mnuInsertDefMapAccounts_Click"
        Call msglog(ErrorCaption, False, True)
    End Sub
    ''' <summary>
    ''' Works out which rows to walk and brackets the walk with state saves and restores.
    ''' HeaderIndex is matched against the first character of column 11. If rows 8–12 start with "A"
    ''' and row 13 with "B", HeaderIndex "A" gives j=8 and v=13, so rows 8 to 12 are walked. An
    ''' empty HeaderIndex walks from row 8 to the last row.
    ''' </summary>
    Public Sub colorUnlinked_event(Optional ByRef HeaderIndex As String = "", Optional ByRef dontColor As Boolean = True)
        On Error GoTo LabelErr

        Dim t As Boolean
        Dim v As Integer
        Dim i As Integer, j As Integer
        Dim savedCursor As Integer = MSFgTrialBal.Row
        Dim v2 As Integer
        Dim savedExit As Boolean
        v2 = MSFgTrialBal.Col
        ' This early return happens before any grid or flag state is changed, so nothing needs
        ' restoring.
        If BlockFeatures("ITRDATAENTRY", returnTB_ITRFormname(), False) Then
            Exit Sub
        End If
        ' ExitRowColChange is held True while ColorCellIfNotLinked moves Row and Col. It is
        ' restored on both the normal exit and the error exit.
        savedExit = ExitRowColChange
        ExitRowColChange = True
        t = MSFgTrialBal.Redraw
        MSFgTrialBal.Redraw = False
        If HeaderIndex <> "" Then
            For i = 8 To MSFgTrialBal.Rows - 1
                ' j takes the first row whose leading character matches. v takes the first later
                ' row that no longer matches, which ends the range.
                If HeaderIndex = Mid(MSFgTrialBal.TextMatrix(i, 11), 1, 1) And j = 0 Then
                    j = i
                ElseIf HeaderIndex <> Mid(MSFgTrialBal.TextMatrix(i, 11), 1, 1) And Not j = 0 Then
                    v = i
                    Exit For
                End If
            Next
        Else
            j = 8
            v = MSFgTrialBal.Rows
        End If

        ' nextStartRow starts at 0 and is written by nested calls to mark where each group ends.
        ColorCellIfNotLinked(j, v, 0, HeaderIndex, False, False, dontColor)

        ' The cursor is put back because ColorCellIfNotLinked points Row and Col at each row it
        ' checks.
        MSFgTrialBal.Row = savedCursor
        MSFgTrialBal.Col = v2
        ExitRowColChange = savedExit
        MSFgTrialBal.Redraw = t
        Exit Sub
LabelErr:
        Dim ErrorCaption As String = Err.Description & Space(10) & "colorUnlinked_event"
        Call msglog(ErrorCaption, False, True)
        ExitRowColChange = savedExit
        MSFgTrialBal.Redraw = t
    End Sub
    ''' <summary>
    ''' Recursive walk that returns True when any row it handled was tagged red. A row whose column
    ''' 18 is not "N" is a group, and its children are walked in a nested call starting at the next
    ''' row. Example: group row 10 "1.2", then 11 "1.2.1" (N), 12 "1.2.2" (N), 13 "1.3". The nested
    ''' call checks rows 11 and 12, meets row 13 whose prefix "1" is not "1.2", sets nextStartRow=12
    ''' and returns. The caller then continues at 13. If either leaf lacks a map, row 10 turns red
    ''' as well.
    ''' </summary>
    Private Function ColorCellIfNotLinked(ByVal StartRow As Integer, ByVal lastrow As Integer, ByRef nextStartRow As Integer, Optional ByRef Index As String = "", Optional ByRef stopRecursion As Object = False, Optional ByVal fromRecursion As Boolean = False, Optional ByRef dontColor As Boolean = False) As Boolean
        On Error GoTo LabelErr

        Dim itr As Integer
        Dim SubLedIndex As String = ""
        For itr = StartRow To lastrow - 1
            ' In a nested call, the parent is row StartRow-1. Once a row without a dot, or with a
            ' different prefix before its last dot, is reached, the group has ended. nextStartRow
            ' is then set one row back so the caller's Next lands on that row.
            If fromRecursion Then
                If InStr(1, MSFgTrialBal.TextMatrix(itr, 11), ".") > 0 Then
                    If MSFgTrialBal.TextMatrix(StartRow - 1, 11) <> Mid(MSFgTrialBal.TextMatrix(itr, 11), 1, InStrRev(MSFgTrialBal.TextMatrix(itr, 11), ".") - 1) Then
                        nextStartRow = itr - 1
                        Exit Function
                    End If
                Else
                    nextStartRow = itr - 1
                    Exit Function
                End If
            End If


            If MSFgTrialBal.TextMatrix(itr, 18) <> "N" Then
                ' The group turns red when any descendant is red. The result is also stored as
                ' this call's return value, so the red mark spreads up through every enclosing
                ' group.
                If ColorCellIfNotLinked(itr + 1, lastrow + 1, nextStartRow, SubLedIndex, stopRecursion, True, dontColor) Then
                    Call writeCellColor_link(itr, "red")


                    If Not dontColor Then

                        Call trailbal_appearence(itr, False)
                    End If
                    ColorCellIfNotLinked = True
                Else
                    ' Row and Col are pointed at column 10 of this row so that CellBackColor reads
                    ' that cell. The appearance refresh runs only when the cell has exactly that
                    ' background value.
                    MSFgTrialBal.Row = itr
                    MSFgTrialBal.Col = 10
                    Call writeCellColor_link(itr, "default")

                    If System.Drawing.ColorTranslator.ToOle(MSFgTrialBal.CellBackColor) = RGB(255, 245, 240) AndAlso Not dontColor Then


                        Call trailbal_appearence(itr, False)

                    End If
                End If
                ' Jumps past the rows already handled by the nested call. The loop's Next then
                ' moves to the first row outside the group.
                itr = nextStartRow
            Else


                ' A leaf is checked only when the text before its last dot equals the index of row
                ' StartRow-1. For top-level calls, that is row 7.
                If Mid(MSFgTrialBal.TextMatrix(itr, 11), 1, InStrRev(MSFgTrialBal.TextMatrix(itr, 11), ".") - 1) = MSFgTrialBal.TextMatrix(StartRow - 1, 11) Then
                    If Not mapExist(itr, MSFgTrialBal) Then
                        Call writeCellColor_link(itr, "red")
                        If Not dontColor Then
                            Call trailbal_appearence(itr, False)
                        End If
                        ColorCellIfNotLinked = True
                    Else
                        Call writeCellColor_link(itr, "default")
                        If Not dontColor Then
                            Call trailbal_appearence(itr, False)

                        End If
                    End If
                End If
            End If


            ' Advances pb1 once per row visited in this loop. Rows skipped by the jump above are
            ' counted inside the nested call instead.
            Call IncrmtProgressBar(pb1, 1, Nothing)
        Next

        Exit Function
LabelErr:
        Dim ErrorCaption As String = Err.Description & Space(10) & "ColorCellIfNotLinked"
        Call msglog(ErrorCaption, False, True)
    End Function
    ''' <summary>
    ''' Sets or clears the linkcolor tag inside column 21, which holds "#key$value|" pairs. Example:
    ''' "#a$1|#linkcolor$red|" with color "default" becomes "#a$1|", while "red" leaves the text
    ''' unchanged. When no tag exists yet, "#linkcolor$" plus the given value is appended as is,
    ''' including "default".
    ''' </summary>
    Private Sub writeCellColor_link(ByVal row As Integer, ByVal color As String)
        On Error GoTo LabelErr

        Dim searchStr As String
        Dim newStr As String = ""
        Dim brkCellStr As String

        brkCellStr = MSFgTrialBal.TextMatrix(row, 21)
        ' searchStr rebuilds the exact existing tag from its current value, so Replace swaps the
        ' whole tag, delimiter included.
        searchStr = "#linkcolor$" & getArgColVal("linkcolor", brkCellStr) & "|"

        If color <> "default" Then
            newStr = "#linkcolor$" & color & "|"
        End If
        If InStr(1, brkCellStr, "#linkcolor$") > 0 Then

            MSFgTrialBal.TextMatrix(row, 21) = Replace(brkCellStr, searchStr, newStr)
        Else
            MSFgTrialBal.TextMatrix(row, 21) = brkCellStr & "#linkcolor$" & color & "|"
        End If

        Exit Sub
LabelErr:
        Dim ErrorCaption As String = Err.Description & Space(10) & "writeCellColor_link"
        Call msglog(ErrorCaption, False, True)
    End Sub

    ''' <summary>
    ''' Walks the schedule grid from the bottom up. For each visible row with an amount, it counts
    ''' the dots in SchTBIndexCol to get the row's depth. It then compares that depth with the
    ''' nearest rows above and below whose index lacks "*N". If the row's depth differs from both,
    ''' the row is alone at its level, so its inner amount is cleared and the main amount text is
    ''' set to black (OLE 0). Example: "1" (0 dots), "1.1" (1 dot), "2" (0 dots) clears row "1.1".
    ''' </summary>
    Private Sub RemoveSingleChildInnerAmount(ByRef MsfgSch As AxwingridCAERPV1.Axwingrid)
        On Error GoTo LabelErr

        Dim i As Integer, j As Integer
        Dim key As String
        Dim lenPrnt As Integer, LenNxtPrnt As Integer
        Dim ColFound As Boolean
        Dim csc As Integer
        Dim nxtRw As Integer
        Dim NextDigColSTart As Integer
        Dim lenNextPrnt As Integer
        Dim v As Integer
        Dim prnt As Integer

        csc = 2
        ' Raises the lowest row scanned from 2 to 3 under these settings. ay_First_part is
        ' compared as a string.
        If IsTBvertical And ay_First_part >= "2022" And UCase(select_status) = UCase("Domestic Company") Then
            csc = 3
        End If
        For i = MsfgSch.Rows - 1 To csc Step -1
            If MsfgSch.RowHeight(i) > 0 Then
                ColFound = True
                ' Which columns hold the amount depends on the schedule style option: debit and
                ' credit columns for "Separate Columns", otherwise the single Rs column.
                If UCase(GetOptionsGridValue(OptGrdSchStyle)) = UCase("Separate Columns") Then
                    If Trim(MsfgSch.TextMatrix(i, SchDrCol1)) = "" And MsfgSch.TextMatrix(i, SchCrCol1) = "" Then
                        ColFound = False
                    End If
                Else
                    If Trim(MsfgSch.TextMatrix(i, SchRsCol1)) = "" Then
                        ColFound = False
                    End If
                End If
                If ColFound Then

                    ' A row is skipped when the row below it has SchDescr in SchOrgNumCol.
                    If i <> MsfgSch.Rows - 1 AndAlso InStr(1, Trim(MsfgSch.TextMatrix(i + 1, SchOrgNumCol)), SchDescr) > 0 Then
                        ColFound = False
                    End If
                End If
                If ColFound Then
                    key = Trim(MsfgSch.TextMatrix(i, SchTBIndexCol))
                    If Trim(key) <> "" Then
                        lenPrnt = Len(key) - Len(Replace(key, ".", ""))
                        ' The last row has no row below it, so only the row above is used and both
                        ' depths are set to it. For row 2, only the row below is used.
                        If i = MsfgSch.Rows - 1 Then

                            v = i - 1
                            For j = i - 1 To 0 Step -1
                                If InStr(1, MsfgSch.TextMatrix(j, SchTBIndexCol), "*N") = 0 Then
                                    v = j
                                    Exit For
                                End If
                            Next
                            nxtRw = v
                            LenNxtPrnt = Len(Trim(MsfgSch.TextMatrix(nxtRw, SchTBIndexCol))) - Len(Replace(Trim(MsfgSch.TextMatrix(nxtRw, SchTBIndexCol)), ".", ""))
                            lenNextPrnt = LenNxtPrnt
                        ElseIf i = 2 Then
                            nxtRw = i + 1
                            NextDigColSTart = i + 1
                            For j = NextDigColSTart To MsfgSch.Rows - 1
                                If InStr(1, MsfgSch.TextMatrix(j, SchTBIndexCol), "*N") = 0 Then
                                    nxtRw = j
                                    Exit For
                                End If
                            Next
                            lenNextPrnt = Len(Trim(MsfgSch.TextMatrix(nxtRw, SchTBIndexCol))) - Len(Replace(Trim(MsfgSch.TextMatrix(nxtRw, SchTBIndexCol)), ".", ""))
                            LenNxtPrnt = lenNextPrnt
                        Else
                            v = i - 1
                            For j = i - 1 To 0 Step -1
                                If InStr(1, MsfgSch.TextMatrix(j, SchTBIndexCol), "*N") = 0 Then
                                    v = j
                                    Exit For
                                End If
                            Next
                            prnt = v
                            LenNxtPrnt = Len(Trim(MsfgSch.TextMatrix(prnt, SchTBIndexCol))) - Len(Replace(Trim(MsfgSch.TextMatrix(prnt, SchTBIndexCol)), ".", ""))
                            nxtRw = i + 1
                            NextDigColSTart = i + 1
                            For j = NextDigColSTart To MsfgSch.Rows - 1
                                If InStr(1, MsfgSch.TextMatrix(j, SchTBIndexCol), "*N") = 0 Then
                                    nxtRw = j
                                    Exit For
                                End If
                            Next
                            lenNextPrnt = Len(Trim(MsfgSch.TextMatrix(nxtRw, SchTBIndexCol))) - Len(Replace(Trim(MsfgSch.TextMatrix(nxtRw, SchTBIndexCol)), ".", ""))
                        End If
                        ' Clearing happens only when the depth differs from both neighbours. A
                        ' match on either side keeps the amount.
                        If lenPrnt <> LenNxtPrnt And lenPrnt <> lenNextPrnt Then
                            If UCase(GetOptionsGridValue(OptGrdSchStyle)) = UCase("Separate Columns") Then
                                MsfgSch.TextMatrix(i, SchDrCol1) = ""
                                MsfgSch.TextMatrix(i, SchCrCol1) = ""

                                ' The cell must be selected through Col/Row and ColSel/RowSel so
                                ' that CellForeColor applies to that one cell.
                                MsfgSch.Col = SchDrCol
                                MsfgSch.ColSel = SchDrCol
                                MsfgSch.Row = i
                                MsfgSch.RowSel = i
                                MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(0)

                                MsfgSch.Col = SchCrCol
                                MsfgSch.ColSel = SchCrCol
                                MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(0)

                            Else
                                MsfgSch.TextMatrix(i, SchRsCol1) = ""

                                MsfgSch.Col = SchRsCol
                                MsfgSch.ColSel = SchRsCol
                                MsfgSch.Row = i
                                MsfgSch.RowSel = i
                                MsfgSch.CellForeColor = System.Drawing.ColorTranslator.FromOle(0)

                            End If

                        End If

                    End If
                End If
            End If
        Next

        Exit Sub
LabelErr:
        Dim ErrorCaption As String = Err.Description & Space(10) & "RemoveSingleChildInnerAmount"
        Call msglog(ErrorCaption, False, True)
    End Sub
    ''' <summary>
    ''' The parameter shares the name of the form's grid, so inside this method MSFgTrialBal means
    ''' the grid that was passed in.
    ''' </summary>
    Private Sub CopyReservedNameToMapReservedName(ByRef MSFgTrialBal As AxwingridCAERPV1.Axwingrid)
        On Error GoTo LabelErr
        Dim v As Integer, i As Integer

        For i = 8 To MSFgTrialBal.Rows - 1
            If IsNormalIndex(Trim(MSFgTrialBal.TextMatrix(i, 11))) Then
                ' Only rows not marked "H" in column 18, with column 22 empty and column 19
                ' filled, are filled in. Existing values in column 22 are never overwritten.
                If Trim(MSFgTrialBal.TextMatrix(i, 18)) <> "H" And Trim(MSFgTrialBal.TextMatrix(i, 22)) = "" Then
                    If Trim(MSFgTrialBal.TextMatrix(i, 19)) <> "" Then
                        ' A getrownum result of 8 or more is treated as a found mapping row. Its
                        ' columns 0 and 7 are then copied into columns 22 and 27.
                        v = getrownum(MSFgTrialBal.TextMatrix(i, 19), 0, MsfgMappingRes, 1)
                        If v >= 8 Then
                            MSFgTrialBal.TextMatrix(i, 22) = Trim(MsfgMappingRes.TextMatrix(v, 0))
                            MSFgTrialBal.TextMatrix(i, 27) = Trim(MsfgMappingRes.TextMatrix(v, 7))
                        End If
                    End If
                End If
            Else
                Exit For
            End If

        Next
        Exit Sub
LabelErr:
        Dim ErrorCaption As String = Err.Description & Space(10) & "CopyReservedNameToMapReservedName"
        Call msglog(ErrorCaption, False, True)
    End Sub
    Private Sub MsfgSch_MouseDownEvent(ByVal eventSender As Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles MsfgSch.MouseDownEvent
        On Error GoTo LabelErr
        ' On every mouse button press, the narration frame and these edit-menu items are hidden.
        FraNarration.Visible = False
        mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SHOWDETAILSINSCHEDULE")).Visible = False
        mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "DONOTPRINTTHISGROUP")).Visible = False
        mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "ADJENTRY")).Visible = False
        _mnuEditBsPlArray_2.Visible = False
        mnuEditBsPlArray(menu_index(mnuEditBsPlArray, GRPBEHAVELIKESUBLEDGER)).Visible = False
        mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "CUSTOMISE")).Visible = False
        mnuEditBsPlArray(menu_index(mnuEditBsPlArray, "SIGNDET")).Visible = False
        _mnuEditBsPlArray_4.Visible = False
        ' Button 2 moves the cursor to the clicked cell. The popup opens only on the description
        ' column at row 2 or below, and only when FindIndexInTB finds the row's index in the trial
        ' balance.
        If eventArgs.button = 2 Then
            MsfgSch.Col = MsfgSch.MouseCol
            MsfgSch.Row = MsfgSch.MouseRow
            If MsfgSch.Col = SchDespCol And MsfgSch.Row >= 2 Then

                If FindIndexInTB(MSFgTrialBal, Trim(MsfgSch.TextMatrix(MsfgSch.Row, SchTBIndexCol)), MsfgSch.TextMatrix(MsfgSch.Row, SchOrgNumCol)) <> -1 Then
                    ShowPopupMenu(MousePosition.X, MousePosition.Y, Me, mnuEditBsPl, False)
                End If
            End If
        End If

        Exit Sub
LabelErr:
        Dim ErrorCaption As String = Err.Description & Space(10) & "MsfgSch_MouseDown"
        Call msglog(ErrorCaption, False, True)
    End Sub

    Public Sub mnuInsertGroup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuInsertGroup.Click

        ' GetIndex runs before the error handler is set up, so an exception here goes to the
        ' caller instead of to msglog.
        Dim Index As Integer = mnuInsertGroup.GetIndex(eventSender)
        On Error GoTo Err_
        ' Hands the clicked item's Tag to the shared handler, so menu items are told apart by Tag
        ' and not by index.
        mnuInsertGroup_Click_event(mnuInsertGroup(Index).Tag)
        Exit Sub
Err_:
        Dim errDescript As String = Err.Description & Space(10) & "mnuInsertGroup_Click"
        Call msglog(errDescript, False, True)
    End Sub
    Public Sub mnuTbEditArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTbEditArray.Click
        Dim Index As Integer = mnuTbEditArray.GetIndex(eventSender)
        On Error GoTo Err_
        ' Uses the same Tag-based dispatch as mnuInsertGroup_Click.
        mnuTbEditArray_Click_event(mnuTbEditArray(Index).Tag)
        Exit Sub
Err_:
        Dim errDescript As String = Err.Description & Space(10) & "mnuTbEditArray_Click"
        Call msglog(errDescript, False, True)
    End Sub

End Class
