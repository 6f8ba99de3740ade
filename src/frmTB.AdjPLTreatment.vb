' Posts a range of closing-entry rows into the P&L appropriation block of the trial-balance grid,
' turning each account on those rows that is not the P&L account into a child row under an
' appropriation parent row. It first finds or builds that parent in one of three ways: it reuses
' an existing parent, promotes a leaf row into a parent with the leaf as its first child, or
' inserts a new parent above the row whose serial is "8". Each amount is then merged into that
' account's existing child row or added as a new child numbered after the highest existing one.
' The account itself is posted on the opposite side through AdjEntriesToTB. Finally the children
' are netted into the parent's debit or credit column, and the tree view and grid appearance are
' refreshed.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math


Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
    Private Sub AdjPLTreatment(ByVal Adj_start_row As Integer, ByVal Adj_end_row As Integer, ByVal PL_name As String, ByRef MsfgTbCurGrid As AxwingridCAERPV1.Axwingrid)
        ' Any runtime error jumps to the handler, which only logs it, so rows already inserted or
        ' edited before the failure stay in the grid.
        On Error GoTo ErrHandler
        ' LoopStartRow is set only when a brand-new parent is inserted. It later stops new
        ' children from getting a column 26 parent name, and it makes the routine call AdjPLAdd.
        Dim LoopStartRow, AddAdjEntryStatus As Boolean
        Dim level, row_Appr, Levelcheck As Integer
        Dim row_Appr1 As Integer
        Dim StrDrCr As String
        Dim inserted_rows As Integer
        Dim strAdjacccode As String = ""

        Dim coma_count_app_row As Short
        Dim coma_count_serial_No As Short
        Dim coma_dif_serial_No As Short
        Dim col_for_entry As Integer
        Dim opp_col_for_entry As Integer
        Dim inserted_row As Integer
        Dim total_opp_value As Double
        Dim total_col_value As Double
        Dim StrAdjDetails As String = ""

        'DUE TO INSERT ROW APPEARENCES TREEVIEW CHANGED IN LATE BINDING

        'FINDING THE APPROPRATION ROW(PL CHILD ROW) TO WHICH THE ENTRY IS TO BE POSTED & ITS LEVEL
        For row_Appr1 = MsfgTbCurGrid.Rows - 1 To 8 Step -1
            ' The scan runs bottom-up from the last row to row 8, so if several rows carry the
            ' resource name in column 19, the lowest one wins. The comparison ignores case and
            ' surrounding spaces.
            If UCase(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr1, 19))) = UCase(GetResNamePLApp) Then  'New code for the res
                row_Appr = row_Appr1
                Exit For
            End If
        Next


        If row_Appr = 0 Then

            ' If no row has serial "8", this loop runs out with row_Appr at 7 and Levelcheck stays
            ' 0, so the Levelcheck >= 8 guard below skips all posting.
            For row_Appr = MsfgTbCurGrid.Rows - 1 To 8 Step -1

                If Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr, 11)) = "8" Then
                    ' AddItem at row_Appr inserts the new parent above the serial-"8" row and
                    ' pushes that row down one.
                    MsfgTbCurGrid.AddItem("", row_Appr)
                    MsfgTbCurGrid.set_RowHeight(row_Appr, filemodule.rowheight)

                    MsfgTbCurGrid.set_TextMatrix(row_Appr, 18, "Y")
                    If IsTBvertical() = True Then
                        MsfgTbCurGrid.set_TextMatrix(row_Appr, 4, "P&L appropriation")
                    Else
                        MsfgTbCurGrid.set_TextMatrix(row_Appr, 4, "P&L appropriation entries")
                    End If
                    MsfgTbCurGrid.set_TextMatrix(row_Appr, 19, GetResNamePLApp)

                    MsfgTbCurGrid.set_TextMatrix(row_Appr, 22, MsfgTbCurGrid.get_TextMatrix(row_Appr, 19))
                    ' Column 27 is copied from column 7 of the mapping-grid row that getrownum
                    ' finds for the resource name.
                    MsfgTbCurGrid.set_TextMatrix(row_Appr, 27, MsfgMappingRes.get_TextMatrix(getrownum(MsfgTbCurGrid.get_TextMatrix(row_Appr, 19), 0, MsfgMappingRes, 1), 7))
                    ' With an empty code, new children get serials such as ".1" and ".2", because
                    ' serials are built as strAdjacccode & "." & counter.
                    strAdjacccode = ""
                    AddAdjEntryStatus = True
                    ' Levelcheck is the parent itself, so new children land directly beneath it at
                    ' Levelcheck + 1, + 2, and so on.
                    Levelcheck = row_Appr
                    LoopStartRow = True
                    Exit For
                End If

            Next


        ElseIf Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr, 18)) = "N" Then

            ' The matched row is a leaf. Its current side picks the columns: a positive debit in
            ' column 8 makes column 8 the entry column, otherwise column 9 is.
            If Val(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr, 8))) > 0 Then
                col_for_entry = 8
                opp_col_for_entry = 9
            Else
                col_for_entry = 9
                opp_col_for_entry = 8
            End If
            ' The parent is inserted at row_Appr and the old leaf moves to row_Appr + 1. The
            ' copies below move the serial, resource name (19), column 27 and column 22 up to the
            ' parent and clear the last three on the leaf.
            MsfgTbCurGrid.AddItem("", row_Appr)
            MsfgTbCurGrid.set_RowHeight(row_Appr, filemodule.rowheight)
            If IsTBvertical() = True Then
                MsfgTbCurGrid.set_TextMatrix(row_Appr, 4, "P&L appropriation")
            Else
                MsfgTbCurGrid.set_TextMatrix(row_Appr, 4, "P&L appropriation entries")
            End If
            MsfgTbCurGrid.set_TextMatrix(row_Appr, 18, "Y")
            MsfgTbCurGrid.set_TextMatrix(row_Appr, 11, MsfgTbCurGrid.get_TextMatrix(row_Appr + 1, 11))

            MsfgTbCurGrid.set_TextMatrix(row_Appr, 19, MsfgTbCurGrid.get_TextMatrix(row_Appr + 1, 19))
            MsfgTbCurGrid.set_TextMatrix(row_Appr + 1, 19, "")

            MsfgTbCurGrid.set_TextMatrix(row_Appr, 27, MsfgTbCurGrid.get_TextMatrix(row_Appr + 1, 27))
            MsfgTbCurGrid.set_TextMatrix(row_Appr + 1, 27, "")
            MsfgTbCurGrid.set_TextMatrix(row_Appr, 22, MsfgTbCurGrid.get_TextMatrix(row_Appr + 1, 22))
            MsfgTbCurGrid.set_TextMatrix(row_Appr + 1, 22, "")
            strAdjacccode = MsfgTbCurGrid.get_TextMatrix(row_Appr, 11)
            ' The leaf becomes the first child: for serial "5.3", the parent keeps "5.3" and the
            ' leaf becomes "5.3.1".
            MsfgTbCurGrid.set_TextMatrix(row_Appr + 1, 11, MsfgTbCurGrid.get_TextMatrix(row_Appr + 1, 11) & ".1")
            ' This takes the text after the last dot of the child's serial, so inserted_rows
            ' starts at 1 and the next new child is numbered ".2".
            inserted_rows = Val(Mid(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr + 1, 11)), InStrRev(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr + 1, 11)), ".") + 1))
            MsfgTbCurGrid.set_TextMatrix(row_Appr, 20, MsfgTbCurGrid.get_TextMatrix(row_Appr + 1, 20))
            StrAdjDetails = Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr, 20))
            ' Parent names in column 26 are filled only while that column is visible (width above
            ' 0). LoadParentGrid is set to 1 before GetParentRow is used.
            If MsfgTbCurGrid.get_ColWidth(26) > 0 Then
                LoadParentGrid = 1
                MsfgTbCurGrid.set_TextMatrix(row_Appr, 26, MsfgTbCurGrid.get_TextMatrix(GetParentRow(MsfgTbCurGrid, row_Appr, 8), 4))
                MsfgTbCurGrid.set_TextMatrix(row_Appr + 1, 26, MsfgTbCurGrid.get_TextMatrix(GetParentRow(MsfgTbCurGrid, row_Appr + 1, 8), 4))
            End If

            ' New children are inserted after the promoted leaf.
            Levelcheck = row_Appr + 1
            AddAdjEntryStatus = True
        ElseIf Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr, 18)) = "Y" Then
            strAdjacccode = (MsfgTbCurGrid.get_TextMatrix(row_Appr, 11))

            ' The entry column follows the side of the first child, whose serial is the parent
            ' code & ".1". If no such child exists, both column indexes stay 0.
            For row_Appr1 = row_Appr + 1 To MsfgTbCurGrid.Rows - 1
                If Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr1, 11)) = strAdjacccode & ".1" Then
                    If Val(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr1, 8))) > 0 Then
                        col_for_entry = 8
                        opp_col_for_entry = 9
                    Else
                        col_for_entry = 9
                        opp_col_for_entry = 8

                    End If
                    Exit For
                End If
            Next

            StrAdjDetails = Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr, 20))
            ' The parent's dot count is its length minus its length without dots; for example,
            ' "4.2" gives 1.
            coma_count_app_row = Len(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr, 11)))
            coma_count_serial_No = Len(Replace(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr, 11)), ".", ""))
            coma_dif_serial_No = coma_count_app_row - coma_count_serial_No
            ' Rows directly below the parent that have more dots are its descendants. Levelcheck
            ' ends on the last of them, and inserted_rows holds the largest final segment among
            ' them. For example, children "4.2.1" and "4.2.3" give inserted_rows 3, so the next
            ' new child is "4.2.4".
            For row_Appr1 = row_Appr + 1 To MsfgTbCurGrid.Rows - 1
                coma_count_app_row = Len(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr1, 11)))
                coma_count_serial_No = Len(Replace(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr1, 11)), ".", ""))
                If coma_count_app_row - coma_count_serial_No > coma_dif_serial_No Then
                    Levelcheck = row_Appr1  'SAVE IT FOR FURTHER UTILITY
                    inserted_row = Val(Mid(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr1, 11)), InStrRev(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr1, 11)), ".") + 1))
                    If inserted_row > inserted_rows Then
                        inserted_rows = inserted_row
                    End If
                Else
                    ' With no descendants, the parent itself becomes the insertion anchor. If
                    ' descendants run to the last grid row, the loop ends without reaching this
                    ' line and Levelcheck stays on the last row.
                    If Levelcheck = 0 Then
                        Levelcheck = row_Appr
                    End If
                    Exit For
                End If

            Next
        End If


        'FIND THE LEVEL OF PL APPRO SERIAL NO
        level = 0

        ' num_check marks the last row of the block. It bounds the GetPlRowForCurrentLedger
        ' lookup, it ends the totalling loop, and it moves down each time a child is inserted.
        Dim num_check As Integer
        'LOOPING THE CLOSING ENTRY GRID TO MAKE ASSIGNMENT IN THE P&L APPRO

        Dim row_PL As Integer

        num_check = Levelcheck + level
        ' Levelcheck is below 8 when no parent was found or built, or when the matched row's
        ' column 18 was neither "Y" nor "N". Nothing is posted in those cases.
        If Levelcheck >= 8 Then
            For i = Adj_start_row To Adj_end_row

                'TEMPORARY CREDIT AMOUNT IS ASSIGNED TO DEBIT

                If Trim(MsfgClosingEntry.get_TextMatrix(i, 4)) <> PL_name And Trim(MsfgClosingEntry.get_TextMatrix(i, 5)) <> "" Then

                    ' This is the debit side of a closing row: account in column 4, amount in
                    ' column 5. The row is skipped for the P&L account itself or an empty amount.
                    ' Here the P&L child is credited ("By", column 9) while the account is
                    ' debited.
                    row_PL = GetPlRowForCurrentLedger(MsfgTbCurGrid, MsfgClosingEntry.get_TextMatrix(i, 4), row_Appr, num_check) 'to check wether pl row is already there or not
                    ' -1 means this account has no child between row_Appr and num_check yet, so a
                    ' new child is appended at Levelcheck + level, after the last child.
                    If row_PL = -1 Then

                        level = level + 1
                        row_PL = Levelcheck + level
                        AddAdjEntryStatus = True
                        MsfgTbCurGrid.AddItem("", Levelcheck + level)
                        MsfgTbCurGrid.set_RowHeight(Levelcheck + level, filemodule.rowheight)
                        MsfgTbCurGrid.set_TextMatrix(Levelcheck + level, 4, "By " & MsfgClosingEntry.get_TextMatrix(i, 4))
                        MsfgTbCurGrid.set_TextMatrix(Levelcheck + level, 9, MsfgClosingEntry.get_TextMatrix(i, 5))
                        inserted_rows = inserted_rows + 1
                        ' The new serial is the parent code plus the next counter value, keeping
                        ' child numbers unique under the parent.
                        MsfgTbCurGrid.set_TextMatrix(Levelcheck + level, 11, strAdjacccode & "." & inserted_rows)
                        MsfgTbCurGrid.set_TextMatrix(Levelcheck + level, 20, StrAdjDetails)
                        MsfgTbCurGrid.set_TextMatrix(Levelcheck + level, 18, "N")
                        find_nature(StrAdjDetails, Levelcheck + level, MsfgTbCurGrid)
                        num_check = Levelcheck + level
                        ' Column 26 is filled only when the parent was reused or promoted, not
                        ' when it was newly built.
                        If MsfgTbCurGrid.get_ColWidth(26) > 0 And LoopStartRow = False Then
                            LoadParentGrid = 1
                            MsfgTbCurGrid.set_TextMatrix(Levelcheck + level, 26, MsfgTbCurGrid.get_TextMatrix(GetParentRow(MsfgTbCurGrid, Levelcheck + level, 8), 4))
                        End If
                    Else
                        Dim dr_val As String
                        ' Net is credit − debit + new amount, with commas stripped by
                        ' val_clear_coma. For example, credit "1,000" plus 500 gives 1500, kept as
                        ' "By" in column 9. Debit 2000 plus 500 gives −1500, shown as "To" with
                        ' 1500 in column 8 once the minus sign is removed. A net of 0 takes the
                        ' "To" branch.
                        dr_val = val_clear_coma(MsfgTbCurGrid.get_TextMatrix(row_PL, 9)) - val_clear_coma(MsfgTbCurGrid.get_TextMatrix(row_PL, 8)) + MsfgClosingEntry.get_TextMatrix(i, 5)
                        If dr_val > 0 Then
                            MsfgTbCurGrid.set_TextMatrix(row_PL, 4, "By " & MsfgClosingEntry.get_TextMatrix(i, 4))
                            MsfgTbCurGrid.set_TextMatrix(row_PL, 9, CheckForDecimal(dr_val, False, ""))
                            MsfgTbCurGrid.set_TextMatrix(row_PL, 8, "")
                        Else
                            MsfgTbCurGrid.set_TextMatrix(row_PL, 4, "To " & MsfgClosingEntry.get_TextMatrix(i, 4))
                            MsfgTbCurGrid.set_TextMatrix(row_PL, 8, CheckForDecimal(Replace(dr_val, "-", ""), False, ""))
                            MsfgTbCurGrid.set_TextMatrix(row_PL, 9, "")
                        End If
                        UpdateTreeView(MsfgTbCurGrid, row_PL, 0, True)
                        MsfgTbCurGrid.set_TextMatrix(row_PL, 18, "N")
                        find_nature(StrAdjDetails, row_PL, MsfgTbCurGrid)
                    End If
                    ' This records the posting on the child row as CR, passing column 10 of the
                    ' closing row. AdjEntriesToTB then posts the account itself as DR, passing the
                    ' closing row index i.
                    AddAdjEntryDetailsToTBGrid(MsfgTbCurGrid, "CR", row_PL, (Trim(MsfgClosingEntry.get_TextMatrix(i, 5))), Trim(MsfgClosingEntry.get_TextMatrix(i, 10)))
                    AdjEntriesToTB(Trim(MsfgClosingEntry.get_TextMatrix(i, 4)), Trim(MsfgClosingEntry.get_TextMatrix(i, 5)), "DR", MsfgTbCurGrid, Trim(MsfgClosingEntry.get_TextMatrix(i, 10)), i)

                End If

                ' This mirrors the debit side for column 6 (account) and column 7 (amount): the
                ' P&L child is debited ("To", column 8) and the account is credited.
                If Trim(MsfgClosingEntry.get_TextMatrix(i, 6)) <> PL_name And Trim(MsfgClosingEntry.get_TextMatrix(i, 7)) <> "" Then
                    row_PL = GetPlRowForCurrentLedger(MsfgTbCurGrid, MsfgClosingEntry.get_TextMatrix(i, 6), row_Appr, num_check) 'to check wether pl row is already there or not
                    If row_PL = -1 Then
                        level = level + 1
                        row_PL = Levelcheck + level
                        AddAdjEntryStatus = True
                        MsfgTbCurGrid.AddItem("", Levelcheck + level)
                        MsfgTbCurGrid.set_RowHeight(Levelcheck + level, filemodule.rowheight)
                        MsfgTbCurGrid.set_TextMatrix(Levelcheck + level, 4, "To " & MsfgClosingEntry.get_TextMatrix(i, 6))
                        MsfgTbCurGrid.set_TextMatrix(Levelcheck + level, 8, MsfgClosingEntry.get_TextMatrix(i, 7))
                        inserted_rows = inserted_rows + 1
                        MsfgTbCurGrid.set_TextMatrix(Levelcheck + level, 11, strAdjacccode & "." & inserted_rows)

                        MsfgTbCurGrid.set_TextMatrix(Levelcheck + level, 20, StrAdjDetails)
                        find_nature(StrAdjDetails, Levelcheck + level, MsfgTbCurGrid)

                        MsfgTbCurGrid.set_TextMatrix(Levelcheck + level, 18, "N")
                        num_check = Levelcheck + level
                        If MsfgTbCurGrid.get_ColWidth(26) > 0 And LoopStartRow = False Then
                            LoadParentGrid = 1
                            MsfgTbCurGrid.set_TextMatrix(Levelcheck + level, 26, MsfgTbCurGrid.get_TextMatrix(GetParentRow(MsfgTbCurGrid, Levelcheck + level, 8), 4))
                        End If
                    Else
                        ' Net is debit − credit + amount. A positive net stays "To" in column 8;
                        ' zero or a negative net flips to "By" in column 9 with the sign removed.
                        StrDrCr = val_clear_coma(MsfgTbCurGrid.get_TextMatrix(row_PL, 8)) - val_clear_coma(MsfgTbCurGrid.get_TextMatrix(row_PL, 9)) + MsfgClosingEntry.get_TextMatrix(i, 7)
                        If StrDrCr > 0 Then
                            MsfgTbCurGrid.set_TextMatrix(row_PL, 4, "To " & MsfgClosingEntry.get_TextMatrix(i, 6))
                            MsfgTbCurGrid.set_TextMatrix(row_PL, 8, CheckForDecimal(StrDrCr, False, ""))
                            MsfgTbCurGrid.set_TextMatrix(row_PL, 9, "")

                        Else
                            MsfgTbCurGrid.set_TextMatrix(row_PL, 4, "By " & MsfgClosingEntry.get_TextMatrix(i, 6))
                            MsfgTbCurGrid.set_TextMatrix(row_PL, 9, CheckForDecimal(Replace(StrDrCr, "-", ""), False, ""))
                            MsfgTbCurGrid.set_TextMatrix(row_PL, 8, "")
                        End If
                        UpdateTreeView(MsfgTbCurGrid, row_PL, 0, True)
                        find_nature(StrAdjDetails, row_PL, MsfgTbCurGrid)

                        MsfgTbCurGrid.set_TextMatrix(row_PL, 18, "N")
                    End If

                    AddAdjEntryDetailsToTBGrid(MsfgTbCurGrid, "DR", row_PL, (Trim(MsfgClosingEntry.get_TextMatrix(i, 7))), Trim(MsfgClosingEntry.get_TextMatrix(i, 10)))
                    AdjEntriesToTB(Trim(MsfgClosingEntry.get_TextMatrix(i, 6)), Trim(MsfgClosingEntry.get_TextMatrix(i, 7)), "CR", MsfgTbCurGrid, Trim(MsfgClosingEntry.get_TextMatrix(i, 10)), i)

                End If

            Next

            'CHECKING WHICH ROW HAS TO BE ADDED IN P&L APPRO TO EQUALLY ADJUST THE DIFF WHILE HANDLING SHD BE BYPASSED
            If LoopStartRow = True Then
                ' This runs only for a newly built parent. AdjPLAdd runs over the block, then the
                ' parent's column 20 flag picks the entry column: "I" gives column 9 and "E" gives
                ' column 8. Any other flag leaves the columns unchanged.
                AdjPLAdd(MsfgTbCurGrid, row_Appr, num_check)
                If UCase(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr, 20))) = "I" Then
                    col_for_entry = 9
                    opp_col_for_entry = 8
                ElseIf UCase(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr, 20))) = "E" Then
                    col_for_entry = 8
                    opp_col_for_entry = 9
                End If
            End If


            'FINDING TOTAL COLUMN VALUE & ASSIGNING  TOTAL VALUE IN P&L APPROPRIATION

            For row_Appr1 = row_Appr + 1 To num_check
                ' total_opp_value sums col_for_entry and total_col_value sums the other column,
                ' over every child from row_Appr + 1 to num_check, with commas removed.
                total_opp_value = total_opp_value + Val((Replace(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr1, col_for_entry)), ",", "")))
                total_col_value = total_col_value + Val((Replace(Trim(MsfgTbCurGrid.get_TextMatrix(row_Appr1, opp_col_for_entry)), ",", "")))

            Next
            ' The parent shows the net. For example, with entry column 8, child debits of 3000 and
            ' credits of 1200 put 1800 in column 8; credits of 3500 put 500 in column 9. A net of
            ' zero is written as 0 in the opposite column.
            If total_opp_value - total_col_value > 0 Then
                MsfgTbCurGrid.set_TextMatrix(row_Appr, col_for_entry, total_opp_value - total_col_value)
                MsfgTbCurGrid.set_TextMatrix(row_Appr, opp_col_for_entry, "")
            Else
                MsfgTbCurGrid.set_TextMatrix(row_Appr, opp_col_for_entry, Math.Abs(total_opp_value - total_col_value))
                MsfgTbCurGrid.set_TextMatrix(row_Appr, col_for_entry, "")
            End If

            ' This flag is set whenever a parent is built or promoted, or any child row is
            ' inserted. Merging amounts into existing children of an existing parent skips the
            ' refresh.
            If AddAdjEntryStatus = True Then
                If Levelcheck > 0 Then
                    ' The refresh starts from the row above Levelcheck. Levelcheck is at least 8
                    ' here, so this check always passes.
                    UpdateTreeView(MsfgTbCurGrid, Levelcheck - 1, 0, False)
                End If
                trailbal_appearence(0, False)
            End If
        End If
        Exit Sub
ErrHandler:
        ' The log line holds the error description followed by the procedure name.
        msglog(Err.Description & Space(10) & "AdjPLTreatment", False, True)
    End Sub
End Class
