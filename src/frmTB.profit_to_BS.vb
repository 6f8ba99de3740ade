' Inserts a profit, loss or appropriation line into the adjusted trial balance grid
' MSFgTrialBalAdj as the next child of a balance-sheet account row. The parent row is found by a
' text search. The new row's dotted index in column 11 is built from the parent's index, and
' amounts are placed by their sign. Each amount pair is then passed through the msfgroundoff
' scratch grid with RoundOffToRs. The scratch grid is cleared before and between those passes, so
' their order matters.
Option Strict Off
Option Explicit On
Imports TelvaNix.GRIDSETLib
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTB
#Region "Constants"
    Inherits System.Windows.Forms.Form

#End Region


#Region "Grid Variables"


#End Region

#Region "variables"


#End Region

#Region "table post adjust - vertical"


#Region "Constant Variables"


#Region "To Provide  the P&L Appropriation A/c Item in Adjusted Entry Instead P&L Appropriation A/C"
#End Region

#End Region


#Region "Module Level Variables"


#End Region



    ''' <summary>
    ''' Returns True once a row is inserted or the scan ends. It returns False, the Boolean default,
    ''' when no usable parent row is found or an error is logged.
    ''' </summary>
    Private Function profit_to_BS(ByVal profit_amt As String, Optional ByRef opng_bal As Boolean = False, Optional ByRef ProfitorLoss As String = "", Optional ByRef OrigDesc As String = "", Optional ByRef Prevprofit_amt As String = "") As Boolean
        On Error GoTo err

        Dim len1 As Integer
        Dim len2 As Integer
        Dim off_cnt As Integer
        Dim X As Integer
        Dim I As Integer
        Dim SortAccnt As Integer
        Dim profit_index As Integer
        Dim profitLike As String
        Dim OptPLBSProfitAccText As String
        OptPLBSProfitAccText = ""
        ' Any other ProfitorLoss value, including the empty default, leaves the description empty
        ' until the vertical branch below may set it.
        If ProfitorLoss = "PROFIT" Then
            OptPLBSProfitAccText = GetOptionsGridValue(OptGrdPLBSProfit)
        ElseIf ProfitorLoss = "LOSS" Then
            OptPLBSProfitAccText = GetOptionsGridValue(OptGrdPLBSLoss)
        ElseIf ProfitorLoss = "APPR" Then
            OptPLBSProfitAccText = GetOptionsGridValue(OptGrdPLBSApprFrofit)
        End If

        ' The scratch grid must start empty, because filling_msfgroundoff builds on whatever rows
        ' it already holds.
        Me.msfgroundoff.Rows = 0
        Me.msfgroundoff.Cols = 2

        Dim IsTBadstvertical As Boolean
        Dim PLAccountRow As Integer
        If IsTBvertical() = True Then
            IsTBadstvertical = True
        End If
        Dim ProfitLossIndex7to1 As Integer    'Index 7 in 18 digit format



        ' In vertical layout the search first tries the appropriation account name in column 19.
        ' If that is not found, it falls back to the reserves name in column 22. The description
        ' then always comes from the PLBS_APPR2 constant.
        If IsTBadstvertical = True Then
            profitLike = PLApprEntryAccountNameInAdjEntry
            SortAccnt = 19
            ProfitLossIndex7to1 = SearchGrid_GetRowNum(MSFgTrialBalAdj, SortAccnt, profitLike, 8, MSFgTrialBalAdj.Rows - 1)
            If ProfitLossIndex7to1 = -1 Then
                profitLike = sReservesAndSurplusAcResName  ' "Reserves & Surplus"
                SortAccnt = 22
            End If
            OptPLBSProfitAccText = GetGlobalConstantValue("PLBS_APPR2", "")
        Else
            profitLike = GetOptionsGridValue(OptGrdPLBSAcount)
            SortAccnt = 22

        End If
        profit_index = SearchGrid_GetRowNum(MSFgTrialBalAdj, SortAccnt, profitLike, 8, MSFgTrialBalAdj.Rows - 1)

        If profit_index <> -1 Then
            ' A matching row marked "N" in column 18 is skipped once, and the search resumes from
            ' the row after it.
            If Trim(MSFgTrialBalAdj.get_TextMatrix(profit_index, 18)) = "N" Then
                profit_index = SearchGrid_GetRowNum(MSFgTrialBalAdj, SortAccnt, profitLike, profit_index + 1, MSFgTrialBalAdj.Rows - 1)
            End If
        End If
        If profit_index <> -1 Then
            ' The parent's column 11 must hold a valid index, since child numbering is derived
            ' from it.
            If (IsNormalIndex(Trim(MSFgTrialBalAdj.get_TextMatrix(profit_index, 11))) = False) Then
                profit_index = -1
            End If
        End If

        ' No parent row means the function sets PLBalanceINBS to 1 and leaves without inserting
        ' anything.
        If (profit_index = -1) Then
            PLBalanceINBS = 1
            Exit Function
        Else
            len1 = Len(Trim(MSFgTrialBalAdj.get_TextMatrix(profit_index, 11)))
            ' len2 is the number of dots in the parent index. For example, "3.2" gives 1.
            len2 = len1 - Len(Replace(Trim(MSFgTrialBalAdj.get_TextMatrix(profit_index, 11)), ".", ""))


            ' Rows after the parent are scanned until one at the parent's level or higher marks
            ' the end of its children. If no such row occurs, nothing is inserted.
            For I = profit_index + 1 To MSFgTrialBalAdj.Rows - 1
                len1 = Len(Trim(MSFgTrialBalAdj.get_TextMatrix(I, 11)))
                off_cnt = len1 - Len(Replace(Trim(MSFgTrialBalAdj.get_TextMatrix(I, 11)), ".", ""))

                ' The first "Profit & Loss A/c" row seen during the scan is remembered, so the new
                ' row can be moved after it.
                If IsTBadstvertical = True And PLAccountRow = 0 Then
                    If MSFgTrialBalAdj.get_TextMatrix(I, 19) = "Profit & Loss A/c" Then
                        PLAccountRow = I
                    End If
                End If

                ' Example: for parent "3.2", children "3.2.1" and "3.2.4" raise X to 4. The next
                ' row "3.3" has 1 dot, so a new row "3.2.5" is inserted above it.
                If off_cnt <= len2 Then
                    MSFgTrialBalAdj.AddItem("", I)
                    If Trim(OrigDesc) <> "" Then
                        MSFgTrialBalAdj.set_TextMatrix(I, 4, OrigDesc)
                    Else
                        MSFgTrialBalAdj.set_TextMatrix(I, 4, OptPLBSProfitAccText)
                    End If
                    X = X + 1
                    MSFgTrialBalAdj.set_TextMatrix(I, 11, Trim(MSFgTrialBalAdj.get_TextMatrix(profit_index, 11)) & "." & CStr(X))

                    ' Column 18 "N" marks this inserted row, which later searches skip.
                    MSFgTrialBalAdj.set_TextMatrix(I, 18, "N")

                    ' A positive amount goes to column 9. A negative amount goes to column 8 as
                    ' its absolute value, so "-500" becomes 500. Zero writes nothing.
                    If Val(profit_amt) > 0 Then
                        MSFgTrialBalAdj.set_TextMatrix(I, 9, profit_amt)
                    ElseIf Val(profit_amt) < 0 Then
                        MSFgTrialBalAdj.set_TextMatrix(I, 8, (-1 * CDbl(profit_amt)))
                    End If


                    ' Previous-period amounts follow the same sign rule, using columns 2 and 1.
                    If Val(Prevprofit_amt) > 0 Then
                        MSFgTrialBalAdj.set_TextMatrix(I, 2, Prevprofit_amt)
                    ElseIf Val(Prevprofit_amt) < 0 Then
                        MSFgTrialBalAdj.set_TextMatrix(I, 1, (-1 * CDbl(Prevprofit_amt)))
                    End If

                    Me.find_nature(MSFgTrialBalAdj.get_TextMatrix(I, 20), I, MSFgTrialBalAdj)

                    ' The current amounts (columns 8 and 9) are passed with False, and the
                    ' previous amounts (columns 1 and 2) with True. The scratch grid is reset
                    ' after each pass.
                    Me.filling_msfgroundoff(Trim(MSFgTrialBalAdj.get_TextMatrix(I, 8)), Trim(MSFgTrialBalAdj.get_TextMatrix(I, 9)), Trim(MSFgTrialBalAdj.get_TextMatrix(I, 11)), True, False)
                    Me.trial_msfgroundoff(MSFgTrialBalAdj, RoundOffToRs, False)

                    Me.msfgroundoff.Rows = 0
                    Me.msfgroundoff.Cols = 2

                    Me.filling_msfgroundoff(Trim(MSFgTrialBalAdj.get_TextMatrix(I, 1)), Trim(MSFgTrialBalAdj.get_TextMatrix(I, 2)), Trim(MSFgTrialBalAdj.get_TextMatrix(I, 11)), True, False)
                    Me.trial_msfgroundoff(MSFgTrialBalAdj, RoundOffToRs, True)

                    Me.msfgroundoff.Rows = 0
                    Me.msfgroundoff.Cols = 2

                    ' set_RowPosition moves the new row to just below the remembered Profit & Loss
                    ' row.
                    If PLAccountRow <> 0 Then
                        MSFgTrialBalAdj.set_RowPosition(I, PLAccountRow + 1)
                    End If
                    Exit For
                Else
                    ' Only direct children, which have exactly one more dot than the parent,
                    ' update X. X keeps the highest last segment seen.
                    If (off_cnt = len2 + 1) Then
                        Dim temp As String
                        temp = Trim(Mid(MSFgTrialBalAdj.get_TextMatrix(I, 11), InStrRev(MSFgTrialBalAdj.get_TextMatrix(I, 11), ".") + 1))
                        If Val(temp) > X Then
                            X = Val(temp)
                        End If
                    End If
                End If

                'END To Run the Loop Till the End of the Grid
            Next I

        End If

        profit_to_BS = True
        Exit Function
err:
        ' The error is logged with the function name, and the function returns False.
        msglog(Err.Description & Space(10) & "profit_to_BS", False, True)
    End Function

#End Region


End Class
