' Loads a delimited payload into the linked-window grid on MDIItax and filters it against the head
' selections on frmmain. The payload becomes one grid row per record, and a slash-separated head
' list becomes several rows. When the first row is a MAIN row, each row is matched to an income
' head and given a keep/drop marker from the frmmain check boxes. For ay_First_part 2020 and
' later, a prompt may decide whether unselected business, profession or other-sources rows stay.
' In 3CD navigation (ay_First_part 2021 and later with Frm3cdnavigation > 0), an item can instead
' be marked "#NO" in grd3CD, and control passes to getNextLinkrw. What survives is re-sorted, and
' the frmforms "IT" toolbar action is triggered.
Imports Microsoft.VisualBasic.PowerPacks
Imports AxwingridCAERPV1.Axwingrid
Imports System.Xml.XPath

Partial Module ModXML
    ''' <summary>
    ''' Fills MsfgLinkedwindow from LinkedWindw_data and prunes its rows; CheckDiffHead also makes a
    ''' row take over a "#NO" mark already set for the same head on another grd3CD row. Every early
    ''' exit leaves the grid either empty or handed on to getNextLinkrw.
    ''' </summary>
    Public Sub LinkdedWindow_PrepareGridToLocate(ByVal LinkedWindw_data As String, Optional ByVal CheckDiffHead As Boolean = False)
        ' Any runtime error jumps to the handler at the end, which logs it and clears the linked
        ' window.
        On Error GoTo PrepareGridToLocate_Error
        Dim Heads As String, SourceSubtable As String = "", HeadIsSelectedStatus As Boolean, k As Integer, EnabaleRow As Boolean
        Dim ptr As Integer, itransaction_ID As String = "", ItemfoundTobedisabled As Boolean = False, EnabledItemFound As Boolean
        Dim checkLIPexist As Boolean = False, CheckLFPexist As Boolean = False, CheckprofitGainexist As Boolean = False, CheckIncomeothersourceexist As Boolean = False, CheckHPexist As Boolean = False, status As Boolean = False
        Dim SourceNameforChildXMLNode As String = "", RowSelected_Input_and_btnCode As Integer, CheckHeadStatus As String = ""
        Dim arrLinkeddata() As String, arr2() As String, Msgcode As Byte, CheckSpecialIncome As Boolean = False
        Dim ItemName As String, RowToRemove As Byte
        With MDIItax
            Dim line As Integer
            Dim displayline As String
            Dim N As Integer
            Dim NoOfItem_Hitemtag As Integer
            ' Resetting to zero rows and 11 columns gives the fixed layout used below: columns 0
            ' to 5 from the payload, 6 and 7 computed, 8 the payload's seventh field, 9 a
            ' keep/drop marker, and 10 a head name tag.
            .MsfgLinkedwindow.Rows = 0
            .MsfgLinkedwindow.Cols = 11
            .MsfgLinkedwindow.Clear()

            ' Keeps only the text after the first "$%LW$%" marker; the next line cuts it at the
            ' following marker. For "x$%LW$%MAIN|1.01|a$%LW$%y" the result is "MAIN|1.01|a".
            LinkedWindw_data = Mid(LinkedWindw_data, InStr(1, LinkedWindw_data, "$%LW$%", vbTextCompare) + Len("$%LW$%"))
            ' If there is no closing marker, InStr returns 0 and the length becomes -1. Mid
            ' rejects that, so control passes to the error label.
            LinkedWindw_data = Mid(LinkedWindw_data, 1, InStr(1, LinkedWindw_data, "$%LW$%", vbTextCompare) - 1)
            arrLinkeddata = Split(LinkedWindw_data, "|&&|")
            Dim N2 As Integer
            ' An empty payload sets the upper bound to -1, so the record loop does not run and the
            ' grid stays at zero rows.
            If LinkedWindw_data = "" Then
                NoOfItem_Hitemtag = -1
            Else
                NoOfItem_Hitemtag = UBound(arrLinkeddata)
            End If


            For N = LBound(arrLinkeddata) To NoOfItem_Hitemtag
                ' Empty records, such as one left by a trailing "|&&|", add no row.
                If arrLinkeddata(N) <> "" Then
                    arr2 = Split(arrLinkeddata(N), "|")
                    If arrLinkeddata(N) = "" Then
                        N2 = -1
                    Else
                        N2 = UBound(arr2)
                    End If
                    ' Each record adds one row at the bottom, and all writes below address it as
                    ' Rows - 1.
                    .MsfgLinkedwindow.Rows = .MsfgLinkedwindow.Rows + 1

                    ' Each N2 guard stops a short record from indexing past the end of arr2.
                    ' Missing fields leave their cells empty after the Clear above.
                    If N2 >= 0 Then .MsfgLinkedwindow.TextMatrix(.MsfgLinkedwindow.Rows - 1, 0) = Trim(arr2(0))
                    If N2 >= 1 Then .MsfgLinkedwindow.TextMatrix(.MsfgLinkedwindow.Rows - 1, 1) = Trim(arr2(1))
                    If N2 >= 2 Then .MsfgLinkedwindow.TextMatrix(.MsfgLinkedwindow.Rows - 1, 2) = Trim(arr2(2))
                    If N2 >= 3 Then .MsfgLinkedwindow.TextMatrix(.MsfgLinkedwindow.Rows - 1, 3) = Trim(arr2(3))
                    If N2 >= 4 Then .MsfgLinkedwindow.TextMatrix(.MsfgLinkedwindow.Rows - 1, 4) = Trim(arr2(4))
                    If N2 >= 5 Then .MsfgLinkedwindow.TextMatrix(.MsfgLinkedwindow.Rows - 1, 5) = Trim(arr2(5))
                    ' The seventh field goes to column 8, not 6, because columns 6 and 7 are
                    ' filled in by the head loop.
                    If N2 >= 6 Then .MsfgLinkedwindow.TextMatrix(.MsfgLinkedwindow.Rows - 1, 8) = Trim(arr2(6))
                    ' A slash in field 1 means a list of heads. The first head stays in this row,
                    ' and each further one gets a copy of the row with only column 1 changed.
                    If InStr(1, .MsfgLinkedwindow.TextMatrix(.MsfgLinkedwindow.Rows - 1, 1), "/") > 0 Then
                        .MsfgLinkedwindow.TextMatrix(.MsfgLinkedwindow.Rows - 1, 1) = Mid$(Trim(arr2(1)), 1, InStr(1, Trim(arr2(1)), "/") - 1)
                        ' A slash is appended so that every remaining head, including the last,
                        ' ends in "/". For "1.01/1.02/1.03" the row keeps "1.01" and arr2(1)
                        ' becomes "1.02/1.03/".
                        arr2(1) = Mid$(Trim(arr2(1)), InStr(1, Trim(arr2(1)), "/") + 1) & "/"
                        While InStr(1, Trim(arr2(1)), "/") > 0
                            .MsfgLinkedwindow.Rows = .MsfgLinkedwindow.Rows + 1
                            line = .MsfgLinkedwindow.Rows - 1

                            ' The new row copies every cell of the row above, so it carries the
                            ' same record fields.
                            For ptr = 0 To .MsfgLinkedwindow.Cols - 1
                                .MsfgLinkedwindow.TextMatrix(line, ptr) = .MsfgLinkedwindow.TextMatrix(line - 1, ptr)
                            Next
                            .MsfgLinkedwindow.TextMatrix(line, 1) = Mid$(Trim(arr2(1)), 1, InStr(1, Trim(arr2(1)), "/") - 1)
                            ' Removes the head just placed. For "1.02/1.03/" this leaves "1.03/",
                            ' then "", which ends the loop after two extra rows.
                            arr2(1) = Mid$(Trim(arr2(1)), InStr(1, Trim(arr2(1)), "/") + 1)
                        End While
                    End If
                End If
            Next
            Dim CheckHeadCode As String = "", CheckHeadname As String = ""
            ' Filtering happens only when the first row's column 0 reads MAIN, compared without
            ' regard to case. Any other non-empty payload is left in the grid unfiltered.
            If .MsfgLinkedwindow.Rows > 0 AndAlso UCase(.MsfgLinkedwindow.TextMatrix(0, 0)) = "MAIN" Then
                ' The loop runs bottom-up, so the last value left in itransaction_ID is the one
                ' computed for row 0, and later checks against grd3CD use it.
                For k = .MsfgLinkedwindow.Rows - 1 To 0 Step -1
                    EnabaleRow = False
                    CheckHeadStatus = ""
                    HeadIsSelectedStatus = False
                    Heads = .MsfgLinkedwindow.TextMatrix(k, 1)
                    itransaction_ID = ""
                    ' Marker column 9 starts at 0 (keep). It becomes 2 when the row's head is not
                    ' selected, and 1 when its column 4 code has no match in msfg1.
                    .MsfgLinkedwindow.TextMatrix(k, 9) = 0
                    If UCase(.MsfgLinkedwindow.TextMatrix(k, 8)) = "YES" Then EnabaleRow = True
                    ' Column 6 defaults to 1. It is replaced by a combo constant only when the
                    ' matching frmmain check box is checked.
                    .MsfgLinkedwindow.TextMatrix(k, 6) = 1
                    ' Heads are matched by prefix of the trimmed column 1 text, tried in the order
                    ' salary, house, business, capital gain, other sources, and the first match
                    ' wins. A row matching none keeps an empty itransaction_ID and is never marked
                    ' unselected here.
                    If Mid$(Trim(Heads), 1, Len(salaryhead.Value)) = salaryhead.Value Then
                        itransaction_ID = salaryhead.Value
                        CheckHeadStatus = frmmain.lblHeading(2).Text
                        If frmmain.ChkArray(0).CheckState = CheckState.Unchecked Then
                            HeadIsSelectedStatus = True
                        Else
                            .MsfgLinkedwindow.TextMatrix(k, 6) = cntSalarycombo
                        End If
                        If EnabaleRow Then .MsfgLinkedwindow.TextMatrix(k, 7) = 6
                    ElseIf Mid$(Trim(Heads), 1, Len(househead.Value)) = househead.Value Then
                        ' Sub-heads are added to the ID after a pipe. A row whose head starts with
                        ' "2.02" becomes househead.Value & "|2.02", and it counts as unselected
                        ' when ChkArray(2) is unchecked.
                        itransaction_ID = househead.Value
                        CheckHeadStatus = frmmain.lblHeading(3).Text

                        If Mid$(Trim(Heads), 1, Len("2.01")) = "2.01" Then
                            itransaction_ID = itransaction_ID & "|2.01"
                            If frmmain.ChkArray(1).CheckState = CheckState.Unchecked Then
                                HeadIsSelectedStatus = True
                            Else
                                ' The self-occupied combo constant is written only for
                                ' ay_First_part 2020 and later; earlier years keep the default 1
                                ' even when the box is checked.
                                If ay_First_part >= 2020 Then
                                    .MsfgLinkedwindow.TextMatrix(k, 6) = cntSelfOccupiedcombo
                                End If
                            End If
                        ElseIf Mid$(Trim(Heads), 1, Len("2.02")) = "2.02" Then
                            itransaction_ID = itransaction_ID & "|2.02"
                            If frmmain.ChkArray(2).CheckState = CheckState.Unchecked Then
                                HeadIsSelectedStatus = True
                            Else
                                .MsfgLinkedwindow.TextMatrix(k, 6) = cntLetoutcombo
                            End If
                        ElseIf frmmain.ChkArray(1).CheckState = CheckState.Unchecked And _
                            frmmain.ChkArray(2).CheckState = CheckState.Unchecked Then
                            ' A house row matching neither sub-head counts as unselected only when
                            ' both house check boxes are unchecked.
                            HeadIsSelectedStatus = True
                        End If
                        If EnabaleRow Then .MsfgLinkedwindow.TextMatrix(k, 7) = 6
                    ElseIf Mid$(Trim(Heads), 1, Len(businesshead.Value)) = businesshead.Value Then
                        ' The business head has a fixed label here instead of a frmmain caption.
                        ' It uses check boxes 3, 4 and 5 for the sub-heads 3.00.02, 3.01 and 3.02.
                        itransaction_ID = businesshead.Value
                        CheckHeadStatus = "Profits and gains of Business or Profession"
                        ' Sub-head 3.00.02 never changes column 6, unlike 3.01 and 3.02.
                        If Mid$(Trim(Heads), 1, Len("3.00.02")) = "3.00.02" Then
                            itransaction_ID = itransaction_ID & "|3.00.02"
                            If frmmain.ChkArray(3).CheckState = CheckState.Unchecked Then
                                HeadIsSelectedStatus = True
                            End If
                        ElseIf Mid$(Trim(Heads), 1, Len("3.01")) = "3.01" Then
                            itransaction_ID = itransaction_ID & "|3.01"
                            If frmmain.ChkArray(4).CheckState = CheckState.Unchecked Then
                                HeadIsSelectedStatus = True
                            Else
                                .MsfgLinkedwindow.TextMatrix(k, 6) = cntBusinesscombo
                            End If
                        ElseIf Mid$(Trim(Heads), 1, Len("3.02")) = "3.02" Then
                            itransaction_ID = itransaction_ID & "|3.02"
                            If frmmain.ChkArray(5).CheckState = CheckState.Unchecked Then
                                HeadIsSelectedStatus = True
                            Else
                                .MsfgLinkedwindow.TextMatrix(k, 6) = cntProfessioncombo
                            End If
                        ElseIf frmmain.ChkArray(5).CheckState = CheckState.Unchecked And _
                            frmmain.ChkArray(3).CheckState = CheckState.Unchecked And _
                            frmmain.ChkArray(4).CheckState = CheckState.Unchecked Then
                            HeadIsSelectedStatus = True
                        End If
                        If EnabaleRow Then .MsfgLinkedwindow.TextMatrix(k, 7) = 6
                    ElseIf Mid$(Trim(Heads), 1, Len(capitalgainhead.Value)) = capitalgainhead.Value Then
                        ' Capital gain rows with the enable flag get 9 in column 7, while salary,
                        ' house and business rows get 6. Other-sources rows never set column 7.
                        itransaction_ID = capitalgainhead.Value
                        CheckHeadStatus = frmmain.lblHeading(5).Text
                        If Mid$(Trim(Heads), 1, Len("5.01")) = "5.01" Then
                            itransaction_ID = itransaction_ID & "|5.01"
                            If frmmain.ChkArray(6).CheckState = CheckState.Unchecked Then
                                HeadIsSelectedStatus = True
                            Else
                                .MsfgLinkedwindow.TextMatrix(k, 6) = cntLongtermcombo
                            End If
                        ElseIf Mid$(Trim(Heads), 1, Len("5.06")) = "5.06" Then
                            itransaction_ID = itransaction_ID & "|5.06"
                            If frmmain.ChkArray(7).CheckState = CheckState.Unchecked Then
                                HeadIsSelectedStatus = True
                            Else
                                .MsfgLinkedwindow.TextMatrix(k, 6) = cntShorttermcombo
                            End If
                        ElseIf frmmain.ChkArray(7).CheckState = CheckState.Unchecked And _
                            frmmain.ChkArray(6).CheckState = CheckState.Unchecked Then
                            HeadIsSelectedStatus = True
                        End If
                        If EnabaleRow Then .MsfgLinkedwindow.TextMatrix(k, 7) = 9
                    ElseIf Mid$(Trim(Heads), 1, Len(othersourceshead.Value)) = othersourceshead.Value Then
                        ' Other sources has no sub-heads; only ChkArray(8) decides, and its text
                        ' serves as the status label.
                        itransaction_ID = othersourceshead.Value
                        CheckHeadStatus = frmmain.ChkArray(8).Text
                        If frmmain.ChkArray(8).CheckState = CheckState.Unchecked Then HeadIsSelectedStatus = True
                    End If
                    ' Only in 3CD navigation for ay_First_part 2021 and later, this reads the last
                    ' column of the current grd3CD row, which holds a head ID and possibly a "#NO"
                    ' suffix.
                    If ay_First_part >= 2021 And Frm3cdnavigation > 0 Then
                        Dim CheckItemRow_Input_and_btnCode As String = ""
                        ' The check runs inside the row loop, so it is re-read for every
                        ' linked-window row.
                        CheckItemRow_Input_and_btnCode = frmmain.MsfgInter(grd3CD).TextMatrix(frmmain.MsfgInter(grd3CD).Row, frmmain.MsfgInter(grd3CD).Cols - 1)
                        ' An item already marked "#NO" is skipped entirely: the linked grid is
                        ' emptied, a tag is added to proc_stack and getNextLinkrw moves on.
                        If InStr(1, CheckItemRow_Input_and_btnCode, "#NO", vbTextCompare) > 0 Then
                            .MsfgLinkedwindow.Rows = 0
                            proc_stack = proc_stack & ">fv"
                            getNextLinkrw(frmmain.MsfgInter(grd3CD).Row, frmmain.MsfgInter(grd3CD), True)
                            Exit Sub
                        ElseIf itransaction_ID <> "" Then
                            ' A blank cell takes the first non-empty head ID met. Because the loop
                            ' runs bottom-up, that is the lowest-placed recognised row, and later
                            ' rows find the cell already filled.
                            If Trim(CheckItemRow_Input_and_btnCode) = "" Then
                                frmmain.MsfgInter(grd3CD).TextMatrix(frmmain.MsfgInter(grd3CD).Row, frmmain.MsfgInter(grd3CD).Cols - 1) = itransaction_ID
                            End If
                        End If
                        ' If any other grd3CD row already holds this head's ID with "#NO" (exact
                        ' match), the current row inherits that mark and is skipped the same way.
                        If CheckDiffHead Then
                            For RowSelected_Input_and_btnCode = 0 To frmmain.MsfgInter(grd3CD).Rows - 1
                                If RowSelected_Input_and_btnCode <> frmmain.MsfgInter(grd3CD).Row Then
                                    If frmmain.MsfgInter(grd3CD).TextMatrix(RowSelected_Input_and_btnCode, _
                                 frmmain.MsfgInter(grd3CD).Cols - 1) = itransaction_ID & "#NO" Then
                                        .MsfgLinkedwindow.Rows = 0
                                        frmmain.MsfgInter(grd3CD).TextMatrix(frmmain.MsfgInter(grd3CD).Row, _
                                    frmmain.MsfgInter(grd3CD).Cols - 1) = itransaction_ID & "#NO"
                                        proc_stack = proc_stack & ">fw"
                                        getNextLinkrw(frmmain.MsfgInter(grd3CD).Row, frmmain.MsfgInter(grd3CD), True)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' Unselected heads get marker 2. SourceNameforChildXMLNode and SourceSubtable
                    ' are passed in here, and their values at the end choose which empty-window
                    ' message appears.
                    If HeadIsSelectedStatus Then
                        .MsfgLinkedwindow.TextMatrix(k, 9) = 2
                        NonSlectedHeadsubtable_RemoveRow(SourceNameforChildXMLNode, _
                        SourceSubtable, CheckHeadStatus, .MsfgLinkedwindow, k)
                    Else
                        ' For a selected head, a non-empty column 4 code must also appear in
                        ' msfg1; otherwise the row gets marker 1.
                        If Trim(.MsfgLinkedwindow.TextMatrix(k, 4)) <> "" Then
                            HeadIsSelectedStatus = True
                            ' The search starts at msfg1 row 21 and reads column 17. Example: code
                            ' "ABC" matches a cell "abc + 5", because the text before "+" equals
                            ' it without regard to case; a cell "ABC" without "+" does not match.
                            For ptr = 21 To frmmain.msfg1.Rows - 1
                                If InStr(1, frmmain.msfg1.TextMatrix(ptr, 17), .MsfgLinkedwindow.TextMatrix(k, 4), vbTextCompare) > 0 Then
                                    If InStr(1, frmmain.msfg1.TextMatrix(ptr, 17), "+") > 0 Then
                                        If UCase(Trim(Mid(frmmain.msfg1.TextMatrix(ptr, 17), 1, InStr(1, frmmain.msfg1.TextMatrix(ptr, 17), "+") - 1))) = UCase(Trim(.MsfgLinkedwindow.TextMatrix(k, 4))) Then
                                            HeadIsSelectedStatus = False
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next ptr
                        End If
                        If HeadIsSelectedStatus Then
                            .MsfgLinkedwindow.TextMatrix(k, 9) = 1
                            NonSlectedHeadsubtable_RemoveRow(SourceNameforChildXMLNode, _
                            SourceSubtable, CheckHeadStatus, .MsfgLinkedwindow, k)
                        End If
                    End If
                Next k

                ' A temporary last column stores each row's current position. The second sort
                ' below uses it, and it is dropped afterwards.
                .MsfgLinkedwindow.Cols = .MsfgLinkedwindow.Cols + 1
                For k = 0 To .MsfgLinkedwindow.Rows - 1
                    .MsfgLinkedwindow.TextMatrix(k, .MsfgLinkedwindow.Cols - 1) = k
                Next k
                ' Sorting column 9 descending over all rows puts marker 2 rows first, then marker
                ' 1, then marker 0.
                .MsfgLinkedwindow.Col = 9
                .MsfgLinkedwindow.Row = 0
                .MsfgLinkedwindow.RowSel = .MsfgLinkedwindow.Rows - 1
                .MsfgLinkedwindow.Sort = wingridCAERPV1.FlexSortConstants.autoFlexSortDescending
                EnabledItemFound = False
                ' After that sort, this scan sets flags from the leading marker 2 rows and stops
                ' at the first row with another marker. So EnabledItemFound stays False only when
                ' every row is marked 2.
                If ay_First_part >= 2020 Then
                    For k = 0 To .MsfgLinkedwindow.Rows - 1
                        If CDbl(.MsfgLinkedwindow.TextMatrix(k, 9)) = 2 Then
                            displayline = Trim(.MsfgLinkedwindow.TextMatrix(k, 1))

                            ' Other sources is tested first, then 3.00.02, 3.01 and 3.02 by
                            ' prefix. The 3.04.05.01.00.00 head must match exactly.
                            If Mid$(displayline, 1, Len(othersourceshead.Value)) = othersourceshead.Value Then
                                CheckIncomeothersourceexist = True

                            ElseIf Mid$(displayline, 1, Len("3.00.02")) = "3.00.02" Then
                                CheckprofitGainexist = True
                            ElseIf Mid$(displayline, 1, Len("3.01")) = "3.01" Then
                                CheckLFPexist = True

                            ElseIf Mid$(displayline, 1, Len("3.02")) = "3.02" Then
                                checkLIPexist = True

                            ElseIf Trim(displayline) = Trim("3.04.05.01.00.00") Then

                                CheckHPexist = True

                            End If
                        Else
                            EnabledItemFound = True
                            Exit For
                        End If
                    Next k
                    ' When every row is unselected during 3CD navigation, another grd3CD row
                    ' already marked "#NO" for row 0's head ID passes that mark to this item,
                    ' which is then skipped.
                    If Not EnabledItemFound Then
                        If ay_First_part >= 2021 And Frm3cdnavigation > 0 Then
                            For RowSelected_Input_and_btnCode = 0 To frmmain.MsfgInter(grd3CD).Rows - 1
                                If RowSelected_Input_and_btnCode <> frmmain.MsfgInter(grd3CD).Row Then
                                    If frmmain.MsfgInter(grd3CD).TextMatrix(RowSelected_Input_and_btnCode, _
                                 frmmain.MsfgInter(grd3CD).Cols - 1) = itransaction_ID & "#NO" Then
                                        .MsfgLinkedwindow.Rows = 0
                                        frmmain.MsfgInter(grd3CD).TextMatrix(frmmain.MsfgInter(grd3CD).Row, _
                                    frmmain.MsfgInter(grd3CD).Cols - 1) = itransaction_ID & "#NO"
                                        proc_stack = proc_stack & ">fx"
                                        getNextLinkrw(frmmain.MsfgInter(grd3CD).Row, frmmain.MsfgInter(grd3CD), True)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                    End If
                    If Not EnabledItemFound Then
                        ' Profession (3.01), business (3.02) or the exact 3.04.05.01.00.00 head
                        ' decide between two prompts. Only when none is present does the 3.00.02
                        ' or other-sources prompt below apply.
                        If checkLIPexist Or CheckLFPexist Or CheckHPexist Then
                            ' status is set for the three listed status texts (compared in upper
                            ' case) or when 3.01 is present without 3.02. In that case every 3.02
                            ' row is dropped before asking.
                            If UCase(Trim(frmmain.lblchangestatus.Text)) = "TRUST (ITR 7)" Or UCase(Trim(frmmain.lblchangestatus.Text)) = "LOCAL AUTHORITY" Or UCase(Trim(frmmain.lblchangestatus.Text)) = "ARTIFICIAL JURIDICAL PERSON" Then
                                status = True
                            ElseIf CheckLFPexist And (Not checkLIPexist) Then
                                status = True
                            End If
                            If status Then
                                For k = .MsfgLinkedwindow.Rows - 1 To 0 Step -1
                                    If Mid$(Trim(.MsfgLinkedwindow.TextMatrix(k, 1)), 1, Len("3.02")) = "3.02" Then
                                        ' When only one row is left, it is dropped by setting Rows
                                        ' to 0 rather than by RemoveItem.
                                        If .MsfgLinkedwindow.Rows = 1 Then
                                            .MsfgLinkedwindow.Rows = 0
                                        Else
                                            .MsfgLinkedwindow.RemoveItem(k)
                                        End If
                                    End If
                                Next k
                                ' Each "&" in the item name is doubled so that the message shows
                                ' it literally instead of as a mnemonic marker.
                                ItemName = Replace(frmmain.MsfgInter(grd3CD).TextMatrix(frmmain.MsfgInter(grd3CD).Row, 1), "&", "&&")

                                ' A reply of 7, the value of vbNo, disables the item. Any other
                                ' reply tags the 3.04.05.01.00.00 rows with BUSINESS and keeps the
                                ' unselected rows.
                                If MsgWelrezo("2058", "TYPE_OF_INCOME|HEAD_OF_INCOME|ITEM", _
                                      "Business|Business|" & ItemName, "") = 7 Then
                                    ' Outside 3CD navigation the flag only suppresses the
                                    ' empty-window message at the end. The unselected rows are
                                    ' still removed there, because CheckSpecialIncome stays False.
                                    ItemfoundTobedisabled = True
                                    If Frm3cdnavigation > 0 Then
                                        frmmain.MsfgInter(grd3CD).TextMatrix(frmmain.MsfgInter(grd3CD).Row, _
                                   frmmain.MsfgInter(grd3CD).Cols - 1) = itransaction_ID & "#NO"
                                        .MsfgLinkedwindow.Rows = 0
                                        proc_stack = proc_stack & ">fy"
                                        getNextLinkrw(frmmain.MsfgInter(grd3CD).Row, frmmain.MsfgInter(grd3CD), True)
                                        Exit Sub
                                    End If

                                Else
                                    For k = .MsfgLinkedwindow.Rows - 1 To 0 Step -1
                                        If Trim(.MsfgLinkedwindow.TextMatrix(k, 1)) = "3.04.05.01.00.00" Then
                                            .MsfgLinkedwindow.TextMatrix(k, 10) = "BUSINESS"
                                        End If
                                    Next k
                                    CheckSpecialIncome = True
                                End If
                            Else
                                ' Without status, message 2059 offers three outcomes. Reply 2
                                ' empties the grid; 13 keeps business, drops 3.02 rows and tags
                                ' 3.04.05.01.00.00 as BUSINESS; 14 does the same with 3.01 and
                                ' PROFESSION.
                                ItemName = Replace(frmmain.MsfgInter(grd3CD).TextMatrix(frmmain.MsfgInter(grd3CD).Row, 1), "&", "&&")

                                Msgcode = MsgWelrezo("2059", "ITEM", ItemName, "")
                                If Msgcode = 2 Then
                                    .MsfgLinkedwindow.Rows = 0
                                    ItemfoundTobedisabled = True
                                    If Frm3cdnavigation > 0 Then
                                        frmmain.MsfgInter(grd3CD).TextMatrix(frmmain.MsfgInter(grd3CD).Row, _
                                    frmmain.MsfgInter(grd3CD).Cols - 1) = itransaction_ID & "#NO"

                                        .MsfgLinkedwindow.Rows = 0

                                        proc_stack = proc_stack & ">fz"
                                        getNextLinkrw(frmmain.MsfgInter(grd3CD).Row, frmmain.MsfgInter(grd3CD), True)
                                        Exit Sub
                                    End If
                                ElseIf Msgcode = 13 Or Msgcode = 14 Then
                                    ' CheckSpecialIncome keeps the remaining marker 2 rows in the
                                    ' final pass instead of removing them.
                                    CheckSpecialIncome = True
                                    If Msgcode = 13 Then
                                        CheckHeadCode = "3.02"
                                        CheckHeadname = "BUSINESS"
                                    ElseIf Msgcode = 14 Then
                                        CheckHeadCode = "3.01"
                                        CheckHeadname = "PROFESSION"
                                    End If
                                    ' The bottom-up walk lets RemoveItem(k) delete a row without
                                    ' moving any row still to be visited.
                                    For k = .MsfgLinkedwindow.Rows - 1 To 0 Step -1
                                        RowToRemove = 0
                                        If Mid$(Trim(.MsfgLinkedwindow.TextMatrix(k, 1)), 1, Len(CheckHeadCode)) = CheckHeadCode Then
                                            RowToRemove = 1
                                        ElseIf Trim(.MsfgLinkedwindow.TextMatrix(k, 1)) = "3.04.05.01.00.00" Then
                                            .MsfgLinkedwindow.TextMatrix(k, 10) = CheckHeadname
                                        End If
                                        If RowToRemove = 1 Then
                                            If .MsfgLinkedwindow.Rows = 1 Then
                                                .MsfgLinkedwindow.Rows = 0
                                            Else
                                                .MsfgLinkedwindow.RemoveItem(k)
                                            End If
                                        End If
                                    Next k
                                End If
                            End If
                        Else
                            ' With only 3.00.02 present among the business flags, a No reply
                            ' disables the item and a Yes keeps the unselected rows. Any other
                            ' reply leaves CheckSpecialIncome False, so those rows go.
                            If CheckprofitGainexist Then
                                Msgcode = 0
                                ItemName = Replace(frmmain.MsfgInter(grd3CD).TextMatrix(frmmain.MsfgInter(grd3CD).Row, 1), "&", "&&")

                                Msgcode = MsgWelrezo("2058", "TYPE_OF_INCOME|HEAD_OF_INCOME|ITEM", _
                                    "Special Business: Income from Firm, speculation, without books, 44AE…|Special Business 44AD/AE etc." & "|" & ItemName, "")
                                If Msgcode = vbNo Then
                                    ItemfoundTobedisabled = True
                                    If Frm3cdnavigation > 0 Then
                                        frmmain.MsfgInter(grd3CD).TextMatrix(frmmain.MsfgInter(grd3CD).Row, _
                                    frmmain.MsfgInter(grd3CD).Cols - 1) = itransaction_ID & "#NO"

                                        .MsfgLinkedwindow.Rows = 0
                                        proc_stack = proc_stack & ">ga"
                                        getNextLinkrw(frmmain.MsfgInter(grd3CD).Row, frmmain.MsfgInter(grd3CD), True)
                                        Exit Sub
                                    End If
                                ElseIf Msgcode = vbYes Then
                                    CheckSpecialIncome = True
                                End If
                            ElseIf CheckIncomeothersourceexist Then
                                ' This prompt is asked only when there is no 3.00.02 row, so at
                                ' most one of these two prompts appears.
                                Msgcode = 0
                                ItemName = Replace(frmmain.MsfgInter(grd3CD).TextMatrix(frmmain.MsfgInter(grd3CD).Row, 1), "&", "&&")

                                Msgcode = MsgWelrezo("2058", "TYPE_OF_INCOME|HEAD_OF_INCOME|ITEM", _
                                    "Income from Other sources|Income from Other sources" & "|" & ItemName, "")
                                If Msgcode = vbNo Then
                                    ItemfoundTobedisabled = True
                                    If Frm3cdnavigation > 0 Then
                                        frmmain.MsfgInter(grd3CD).TextMatrix(frmmain.MsfgInter(grd3CD).Row, _
                                    frmmain.MsfgInter(grd3CD).Cols - 1) = itransaction_ID & "#NO"

                                        .MsfgLinkedwindow.Rows = 0
                                        proc_stack = proc_stack & ">gb"
                                        getNextLinkrw(frmmain.MsfgInter(grd3CD).Row, frmmain.MsfgInter(grd3CD), True)
                                        Exit Sub
                                    End If
                                ElseIf Msgcode = vbYes Then
                                    CheckSpecialIncome = True
                                End If
                            End If
                        End If
                    End If
                End If
                ' Final pass: marker 2 rows go unless CheckSpecialIncome was set for ay_First_part
                ' 2020 and later. Marker 1 rows go except at position 0 after the sort, and marker
                ' 0 rows always stay.
                For k = .MsfgLinkedwindow.Rows - 1 To 0 Step -1
                    RowToRemove = 0
                    If CDbl(.MsfgLinkedwindow.TextMatrix(k, 9)) = 2 Then
                        If ay_First_part >= 2020 Then
                            If Not CheckSpecialIncome Then RowToRemove = 1
                        Else
                            RowToRemove = 1
                        End If
                    ElseIf CDbl(.MsfgLinkedwindow.TextMatrix(k, 9)) = 1 Then
                        ' A marker 1 row at position 0 is kept, which after the descending sort
                        ' can only happen when no marker 2 rows exist.
                        If k <> 0 Then RowToRemove = 1
                    End If
                    If RowToRemove = 1 Then
                        If .MsfgLinkedwindow.Rows = 1 Then
                            .MsfgLinkedwindow.Rows = 0
                        Else
                            .MsfgLinkedwindow.RemoveItem(k)
                        End If
                    End If

                Next k

                ' When nothing is left, the user is told which source or subtable had no usable
                ' rows, unless a prompt already disabled the item. The window is then cleared.
                If .MsfgLinkedwindow.Rows = 0 Then
                    If Not ItemfoundTobedisabled Then
                        ' Both names set give message 1089, only the source name gives 1090, and
                        ' otherwise 1092 is shown with the subtable name, even if that is empty.
                        If SourceNameforChildXMLNode <> "" And SourceSubtable <> "" Then
                            MsgWelrezo("1089", "SourceName|subtablename", _
                            Replace(SourceNameforChildXMLNode, "&", "") & "|" & Replace(SourceSubtable, "&", "&&"), "")
                        ElseIf SourceNameforChildXMLNode <> "" Then
                            MsgWelrezo("1090", "SourceName", Replace(SourceNameforChildXMLNode, "&", ""), "")
                        Else
                            MsgWelrezo("1092", "subtablename", Replace(SourceSubtable, "&", "&&"), "")
                        End If
                    End If
                    clearLinkedwindowDetails()
                    Erase arr2
                    Erase arrLinkeddata
                    Exit Sub
                End If

                ' Sorting descending on the saved positions reorders the kept rows by where they
                ' sat before the marker sort.
                If .MsfgLinkedwindow.Rows > 1 Then
                    .MsfgLinkedwindow.Col = .MsfgLinkedwindow.Cols - 1
                    .MsfgLinkedwindow.Row = 0
                    .MsfgLinkedwindow.RowSel = .MsfgLinkedwindow.Rows - 1
                    .MsfgLinkedwindow.Sort = wingridCAERPV1.FlexSortConstants.autoFlexSortDescending
                End If

                ' Drops the temporary position column, so the grid returns to 11 columns.
                .MsfgLinkedwindow.Cols = .MsfgLinkedwindow.Cols - 1


                ' LinkedwindowOpen is set only on this path, where rows remain after filtering.
                LinkedwindowOpen = 1

                ' When frmforms is loaded, its "IT" toolbar button handler is invoked directly,
                ' with the button found by toolbar_index.
                If IsFormLoaded("frmforms", "") Then
                    If ay_First_part >= 2023 Then
                        ShowlinkedSTFrame(frmmain.fraprogress, frmmain.ProgressBar2, frmmain.Label4, frmmain._Label2_2)
                    End If
                    frmforms.Toolbar2_ButtonClick(frmforms.Toolbar2.Items(toolbar_index(frmforms.Toolbar2, "IT")), New EventArgs())
                    If ay_First_part >= 2023 Then
                        ' For ay_First_part 2023 and later, the progress bar shown just before
                        ' advances by 10 only if its frame is still visible after the toolbar
                        ' action.
                        If frmmain.fraprogress.Visible Then pBarIncrement(frmmain.ProgressBar2, 10)
                    End If
                End If
            ElseIf .MsfgLinkedwindow.Rows = 0 Then
                ' An empty payload leaves the linked window closed, as the error path did.
                clearLinkedwindowDetails()
            End If
        End With
        ' Non-MAIN payloads also end here, with their rows left in the grid.
        Erase arr2
        Erase arrLinkeddata
        Exit Sub
' Errors from any step, including payload parsing, are logged with the method name and leave the
' linked window cleared.
PrepareGridToLocate_Error:
        msglog(Err.Description & Space(10) & "LinkdedWindow_PrepareGridToLocate", False, True)
        clearLinkedwindowDetails()
    End Sub

End Module
