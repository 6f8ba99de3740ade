' Posts balanced adjustment entries from the closing-entry grid into a trial-balance grid, then
' re-totals that grid. AdjEntriesToBS walks the closing entries group by group and compares each
' group's debit and credit totals. It sends a balanced group to AdjPLTreatment when
' check_PL_adjentries finds the P&L appropriation account, and otherwise line by line to
' AdjEntriesToTB. AdjEntriesToTB adjusts the matching trial-balance row and records the change in
' msfgroundoff, which AdjEntriesToBS empties before and after.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
#Region "Variable Declaration"

#End Region
    ''' <summary>
    ''' Returns True if any group is unbalanced, appending each such group's name to MsgString after
    ''' ", "; those groups are not posted.
    ''' </summary>
    Private Function AdjEntriesToBS(ByRef MsfgTbCurGrid As AxwingridCAERPV1.Axwingrid, Optional ByRef MsgString As String = "") As Boolean
        On Error GoTo Line_error_handler
        Dim PL_name, Check_entries As String
        Dim i, CurRow, j, MaxRow As Integer
        Dim RowNumForGetRowNum As Integer
        Dim TempSumDr, TempSumCr As Double
        PL_name = ""
        msfgroundoff.Rows = 0
        msfgroundoff.Cols = 2
        AdjEntriesToBS = False
        ReverseAdjEntryEffect(MsfgTbCurGrid)
        ' Closing-entry rows start at 8, and a nonblank column 2 marks a group's first row.
        CurRow = 8
        For i = CurRow To MsfgClosingEntry.Rows - 1
            If Trim(MsfgClosingEntry.TextMatrix(i, 2)) <> "" Then
                RowNumForGetRowNum = i
                TempSumCr = 0

                TempSumDr = 0
                ' A group runs from i while column 1 equals the header's column 2 and column 9 is
                ' "E"; MaxRow keeps the last matching row.
                For j = i To MsfgClosingEntry.Rows - 1
                    If Trim(MsfgClosingEntry.TextMatrix(j, 1)) = Trim(MsfgClosingEntry.TextMatrix(RowNumForGetRowNum, 2)) And _
                    Trim(MsfgClosingEntry.TextMatrix(j, 9)) = "E" Then
                        MaxRow = j
                        TempSumDr = TempSumDr + Val(Replace(Trim(MsfgClosingEntry.TextMatrix(j, 5)), ",", ""))
                        TempSumCr = TempSumCr + Val(Replace(Trim(MsfgClosingEntry.TextMatrix(j, 7)), ",", ""))
                    Else
                        Exit For
                    End If
                Next
                ' Both sums pass through Decimal, which keeps at most 15 significant digits, so
                ' float noise does not count as imbalance.
                If CDec(TempSumDr) <> CDec(TempSumCr) Then
                    AdjEntriesToBS = True
                    MsgString = MsgString & ", " & Trim(MsfgClosingEntry.TextMatrix(RowNumForGetRowNum, 2))
                Else
                    If Not check_PL_adjentries(RowNumForGetRowNum, MaxRow, PL_name, MsfgTbCurGrid) Then
                        For j = RowNumForGetRowNum To MaxRow
                            If Trim(MsfgClosingEntry.TextMatrix(j, 4)) <> "" Then
                                ' Each line posts its debit account and amount (columns 4, 5) and
                                ' its credit account and amount (columns 6, 7) separately, tagged
                                ' with the header row's column 10.
                                AdjEntriesToTB(Trim(MsfgClosingEntry.TextMatrix(j, 4)), Trim(MsfgClosingEntry.TextMatrix(j, 5)), "DR", MsfgTbCurGrid, Trim(MsfgClosingEntry.TextMatrix(i, 10)), j)
                            End If
                            If Trim(MsfgClosingEntry.TextMatrix(j, 6)) <> "" Then
                                AdjEntriesToTB(Trim(MsfgClosingEntry.TextMatrix(j, 6)), Trim(MsfgClosingEntry.TextMatrix(j, 7)), "CR", MsfgTbCurGrid, Trim(MsfgClosingEntry.TextMatrix(i, 10)), j)
                            End If
                        Next
                    Else
                        AdjPLTreatment(RowNumForGetRowNum, MaxRow, PL_name, MsfgTbCurGrid)
                    End If
                End If
                ' Skips handled rows: after posting, j is MaxRow + 1, so i becomes MaxRow;
                ' otherwise i becomes the row before the first non-matching one.
                i = Math.Max(i, j - 1)
            End If
        Next
        ' Rounding and totals are recomputed once after all groups.
        trial_msfgroundoff(MsfgTbCurGrid, RoundOffToRs, False)
        msfgroundoff.Rows = 0
        trailbal_total(MsfgTbCurGrid, False)
        Exit Function
Line_error_handler:
        Check_entries = Err.Description & Space(10) & "AdjEntriesToBS"
        msglog(Check_entries, False, True)
    End Function
    ''' <summary>
    ''' Sets PL_name for the caller and returns True at the first row in the range naming it as
    ''' debit (column 4) or credit (column 6) account; otherwise the result stays False.
    ''' </summary>
    Private Function check_PL_adjentries(ByVal start_row As Integer, ByVal End_row As Integer, ByRef PL_name As String, ByRef MsfgTbCurGrid As AxwingridCAERPV1.Axwingrid) As Boolean
        ''routine used for checking the entries made is of P&L account 
        ''routine is used in Closing Entry
        On Error GoTo Line_error_handler
        Dim i As Integer
        PL_name = PLApprEntryAccountNameInAdjEntry
        For i = start_row To End_row
            If Trim(MsfgClosingEntry.TextMatrix(i, 4)) = PL_name Then
                check_PL_adjentries = True
                Exit Function
            End If
            If Trim(MsfgClosingEntry.TextMatrix(i, 6)) = PL_name Then
                check_PL_adjentries = True
                Exit Function
            End If
        Next
        Exit Function
Line_error_handler:
        Dim str As String
        str = Err.Description & Space(10) & "check_PL_adjentries"
        msglog(str, False, True)
    End Function
    ''' <summary>
    ''' ext_row is the posting's own side (8 debit, 9 credit), and nature_row is the opposite side.
    ''' </summary>
    Private Sub AdjEntriesToTB(ByVal search_str As String, ByVal Adj_Amt As String, ByRef col_str As String, ByRef MsfgTbCurGrid As AxwingridCAERPV1.Axwingrid, ByRef AdjEntryRowNum As String, ByVal AdjRow As Integer)
        On Error GoTo Line_error_handler
        Dim ext_row, nature_row, i As Integer
        Dim auto_search_str, as_param, str As String
        Dim n As Short
        auto_search_str = ""
        Adj_Amt = Replace(Adj_Amt, ",", "")
        Select Case col_str
            Case "DR" : ext_row = 8 : nature_row = 9
            Case "CR" : ext_row = 9 : nature_row = 8
        End Select
        If col_str = "CR" Then
            ' With an auto-search value (column 12 for credit, 11 for debit), the name is cut
            ' before its last "(" and one more character, e.g. "Cash (Main)" becomes "Cash". The
            ' matched row's column 11 must then start with that value.
            If Trim(MsfgClosingEntry.TextMatrix(AdjRow, 12)) <> "" Then
                search_str = Mid(search_str, 1, InStrRev(search_str, "(") - 2)
                auto_search_str = Trim(MsfgClosingEntry.TextMatrix(AdjRow, 12))
            End If
        Else
            If Trim(MsfgClosingEntry.TextMatrix(AdjRow, 11)) <> "" Then
                search_str = Mid(search_str, 1, InStrRev(search_str, "(") - 2)
                auto_search_str = Trim(MsfgClosingEntry.TextMatrix(AdjRow, 11))
            End If
        End If
        For i = 8 To MsfgTbCurGrid.Rows - 1
            ''Changed the below code serial no 20 to 18 because for company with more than 14 branch its pushed to serial no 18
            If (UCase(Trim(MsfgTbCurGrid.TextMatrix(i, 4))) = UCase(search_str)) And (UCase(Trim(MsfgTbCurGrid.TextMatrix(i, 18))) = "N") Then
                If auto_search_str = "" Or InStr(1, Trim(MsfgTbCurGrid.TextMatrix(i, 11)), auto_search_str) = 1 Then
                    ' Without an auto-search value, a row whose MSFgTrialBal column 21 contains
                    ' "#ALTNAME$" is skipped.
                    If auto_search_str <> "" Or InStr(1, Trim(MSFgTrialBal.TextMatrix(i, 21)), "#ALTNAME$", CompareMethod.Text) = 0 Then
                        ' With the posting side empty, the amount is netted against the opposite
                        ' side. If that result goes negative the balance flips: a debit of 500 on
                        ' a credit of 300 leaves credit blank and debit 200, and find_nature
                        ' reruns.
                        If Trim(MsfgTbCurGrid.TextMatrix(i, ext_row)) = "" Then
                            MsfgTbCurGrid.TextMatrix(i, nature_row) = Val(Replace(Trim(MsfgTbCurGrid.TextMatrix(i, nature_row)), ",", "")) - Val(Adj_Amt)
                            If Val(MsfgTbCurGrid.TextMatrix(i, nature_row)) < 0 Then
                                MsfgTbCurGrid.TextMatrix(i, ext_row) = Val(Replace(Trim(MsfgTbCurGrid.TextMatrix(i, ext_row)), ",", "")) + Math.Abs(Val(MsfgTbCurGrid.TextMatrix(i, nature_row)))
                                MsfgTbCurGrid.TextMatrix(i, nature_row) = ""
                                find_nature(MsfgTbCurGrid.TextMatrix(i, 20), i, MsfgTbCurGrid)
                            End If

                            filling_msfgroundoff(MsfgTbCurGrid.TextMatrix(i, 8), MsfgTbCurGrid.TextMatrix(i, 9), MsfgTbCurGrid.TextMatrix(i, 11), True, False)
                        Else
                            MsfgTbCurGrid.TextMatrix(i, ext_row) = Val(Adj_Amt) + Val(Replace(Trim(MsfgTbCurGrid.TextMatrix(i, ext_row)), ",", ""))
                            filling_msfgroundoff(MsfgTbCurGrid.TextMatrix(i, 8), MsfgTbCurGrid.TextMatrix(i, 9), MsfgTbCurGrid.TextMatrix(i, 11), True, False)
                        End If
                        AddAdjEntryDetailsToTBGrid(MsfgTbCurGrid, col_str, i, Adj_Amt, CShort(AdjEntryRowNum))

                        ' Only the first matching row is adjusted, and if none matches nothing is
                        ' posted.
                        Exit For
                    End If
                End If
            End If
        Next
        Exit Sub
Line_error_handler:
        str = Err.Description & Space(10) & "AdjEntriesToTB"
        msglog(str, False, True)
    End Sub
End Class
