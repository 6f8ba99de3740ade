' Links trial balance rows to names in the mapping grid and moves trial balance rows by cut and
' paste. In the main grid, column 11 holds a row's index, column 22 its linked name and column 18
' a flag. In the mapping grid, column 0 holds the name, column 5 a nature letter and column 8 a
' flag. Every scan starts at row 8 and most stop at the first main-grid row whose column 11 fails
' IsNormalIndex. PasteRowTB relies on ShiftIndex and ShiftRow having been set beforehand and
' clears ShiftIndex once a paste completes. Each routine logs errors through msglog with its own
' name instead of raising them.
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region "Windows Event"



#End Region

    '' *************************************************************************************************
    '' SUBROUTINE NAME : MsfgMappingRes_DblClick
    ''
    '' DESCRIPTION    : UnMapps the resource from the ledger by clicking in grid msfgmappingres
    ''
    '' SIDE EFFECTS  : None
    ''
    '' *************************************************************************************************

    Private Sub MsfgMappingRes_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgMappingRes.DblClick
        On Error GoTo LocalErr

        Dim Amount As String
        Dim GridStr As String
        Dim StrRemove As String
        Dim RemoveAmt As String
        Dim strResindex As String

        ' Only a double-click in column 7 of a row not flagged "H" in column 8 goes on.
        If UCase(Trim(MsfgMappingRes.TextMatrix(MsfgMappingRes.Row, 8))) = "H" Or MsfgMappingRes.Col <> 7 Then Exit Sub

        ' If the selected main-grid row is already linked to this name, the mapping grid is only
        ' hidden and no link changes.
        If Trim(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 22)) = Trim(MsfgMappingRes.TextMatrix(MsfgMappingRes.Row, 0)) Then

            MsfgMappingRes.Visible = False
            Exit Sub

        End If

        ' Rows drawn shorter than the shared rowheight value are ignored.
        If MsfgMappingRes.RowHeight(MsfgMappingRes.Row) < rowheight Then
            Exit Sub
        End If
        GridStr = UCase(Trim(MsfgMappingRes.TextMatrix(MsfgMappingRes.Row, 5)))

        Select Case GridStr
            Case "A"
                StrRemove = "Asset"

            Case "L"
                StrRemove = "Liability"

            Case "I"
                StrRemove = "Income"

            Case "E"
                StrRemove = "Expense"
        End Select

        strResindex = UCase(Trim(MsfgMappingRes.TextMatrix(MsfgMappingRes.Row, 5)))
        RemoveAmt = getGrpNature(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)) 'To get the amount from proper column
        Amount = GetHeaderName(RemoveAmt)

        ' UpdateTBForMapping_new does the relinking. It is given both grids and their current
        ' rows, so the selection in each grid decides which row and which name are affected.
        UpdateTBForMapping_new(MSFgTrialBal, MSFgTrialBal.Row, MsfgMappingRes, MsfgMappingRes.Row)

        Exit Sub

LocalErr:
        msglog(Err.Description & Space(10) & "MsfgMappingRes_DblClick", False)

    End Sub


    ''-------------------------------------------------------------------------------------------------------------/
    '' SUBROUTINE NAME : LoadAmtLinkedResName
    ''
    '' DESCRIPTION     : Get all Linked amount of Current Link sub ledger  and Fetch
    ''                   the AmountLine of Name  and Display
    ''
    '' SIDE EFFECTS   : None
    ''
    ''-------------------------------------------------------------------------------------------------------------/
    Private Sub LoadAmtLinkedResName()

        Dim AmtIndexCol3 As Integer
        Dim AmtIndexCol4 As Integer
        On Error GoTo LocalErr

        Dim Str As String
        Dim option1 As String = ""
        Dim Bud1 As Integer
        Dim k As Integer
        Dim ResNameIndex As String
        Dim AmtStr As String

        ' Fills column 1 of every mapping row not flagged "H" with the net amount of the main-grid
        ' rows linked to that name.
        For Bud1 = 8 To MsfgMappingRes.Rows - 1
            If Not UCase(Trim(MsfgMappingRes.TextMatrix(Bud1, 8))) = "H" Then
                ResNameIndex = UCase(Trim(MsfgMappingRes.TextMatrix(Bud1, 0)))
                Str = UCase(Trim(MsfgMappingRes.TextMatrix(Bud1, 5)))

                ' The nature letter chooses the digit that a matching index must start with, and
                ' which of columns 8 and 9 is added and which subtracted. "A" and "E" give column
                ' 8 minus column 9, "L" and "I" give column 9 minus column 8. For any other
                ' letter, the values from the previous mapping row carry over.
                Select Case Str

                    Case "A"
                        option1 = 3
                        AmtIndexCol3 = 8
                        AmtIndexCol4 = 9
                    Case "L"
                        option1 = 4
                        AmtIndexCol3 = 9
                        AmtIndexCol4 = 8
                    Case "I"
                        option1 = 5
                        AmtIndexCol3 = 9
                        AmtIndexCol4 = 8

                    Case "E"
                        option1 = 6
                        AmtIndexCol3 = 8
                        AmtIndexCol4 = 9
                End Select

                AmtStr = ""

                For k = 8 To MSFgTrialBal.Rows - 1
                    If IsNormalIndex(MSFgTrialBal.TextMatrix(k, 11)) Then
                        ' A row counts when its linked name equals this mapping name, compared in
                        ' upper case, and its index begins with the chosen digit. For example, an
                        ' "A" name counts only rows whose index starts with "3".
                        If UCase(Trim(MSFgTrialBal.TextMatrix(k, 22))) = ResNameIndex And InStr(1, Trim(MSFgTrialBal.TextMatrix(k, 11)), option1) = 1 Then
                            ' The running total is kept as a string and re-read with Val on each
                            ' match. With "A": a row with 100 and 30 adds 70, a row with 0 and 20
                            ' adds -20, giving 50.
                            AmtStr = Val(AmtStr) + (GetNegetiveAmt(Trim(MSFgTrialBal.TextMatrix(k, AmtIndexCol3)), True) - GetNegetiveAmt(Trim(MSFgTrialBal.TextMatrix(k, AmtIndexCol4)), True))
                        End If
                    Else
                        Exit For
                    End If
                Next
                ' Rows with no matching main-grid row get CheckForDecimal applied to an empty
                ' total.
                MsfgMappingRes.TextMatrix(Bud1, 1) = CheckForDecimal(AmtStr)
            End If
        Next

        Exit Sub

LocalErr:
        msglog(Err.Description & Space(10) & "LoadAmtLinkedResName")

    End Sub


    ''------------------------------------------------------------------------------------------------------/
    ''  SUBROUTINE NAME : PasteRowTB
    ''
    ''  DESCRIPTION     : it paste the copy Row  name to the location That
    ''                    Cutting in the main TB.
    'Parameters         : 1.NoMessage If this para is true then there is no msgbox
    ''                                appearing.
    ''                      2.MapVBYes If this para is true than MsgBox answer is yes
    ''                        by default.
    ''                      3.BringAllCols Passed on when the row is pasted.
    ''                      4.Retunr_ToRow Retunr To the Inserted Row
    ''                                      (This parametere value is used in MappingWindow Working)
    ''  SIDE EFFECTS   : A new row appear in main grid but no new account is create.
    ''
    ''
    ''-------------------------------------------------------------------------------------------------------/

    Private Sub PasteRowTB(Optional ByRef NoMessage As Boolean = False, Optional ByRef MapVBYes As Boolean = False, Optional ByRef BringAllCols As Boolean = False, Optional ByRef Return_ToRow As Integer = 0, Optional ByVal dontCallColoringEvent As Object = False, Optional ByRef msfgTB2 As AxwingridCAERPV1.Axwingrid = Nothing)

        Dim l As Integer
        Dim MsgYesOrNo As MsgBoxResult
        On Error GoTo LocalErr

        Dim PresentGrid As AxwingridCAERPV1.Axwingrid
        Dim RowCol As Integer
        Dim CopyIndex As String
        Dim RetString As String
        Dim msgIndex As String
        Dim OldShiftIndex As String
        Dim MsgLeft As String
        Dim MsgRight As String
        Dim MsgVar1 As String

        ' Works on msfgTB2 when one is passed, otherwise on the main trial balance grid.
        If msfgTB2 Is Nothing Then
            PresentGrid = MSFgTrialBal
        Else
            PresentGrid = msfgTB2
        End If

        RetString = ""
        CopyIndex = ""

        msgIndex = PresentGrid.TextMatrix(PresentGrid.Row, 11)
        ' Pasting onto the row being moved does nothing.
        If (msgIndex = ShiftIndex) Then Exit Sub

        OldShiftIndex = ShiftIndex

        Dim MsgTitle As String
        Dim MsgErr As String

        ' Appending "." stops a row from being pasted under its own descendants. With ShiftIndex
        ' "3.1", the target "3.1.4" compares "3.1." with "3.1." and shows message 398. The target
        ' "3.10" compares "3.1." with "3.10" and passes.
        If (ShiftIndex & ".") = Mid((msgIndex & "."), 1, Len(ShiftIndex) + 1) Then
            MsgErr = "398"
            MsgTitle = ""
            MsgRight = ""
            MsgVar1 = ""
            MsgWelrezo(MsgErr, MsgTitle, MsgRight, MsgVar1)
            GoTo GoToEnd
        End If
        ' A stored row past the end of the grid is reset to the first data row, 8.
        If ShiftRow > PresentGrid.Rows - 1 Then
            ShiftRow = 8
        End If
        ' If the stored row no longer holds ShiftIndex, CheckForLedgerName is asked to find it. If
        ' that returns False, ShiftIndex is cleared and the paste block below is skipped.
        If ShiftIndex <> PresentGrid.TextMatrix(ShiftRow, 11) Then
            If Not CheckForLedgerName(PresentGrid, ShiftIndex, 11, ShiftRow) Then ShiftIndex = ""
        End If
        If ShiftIndex = PresentGrid.TextMatrix(ShiftRow, 11) Then
            RowCol = PresentGrid.Col
            ' This tree sets CopyIndex to "", "UP" or "ERROR". When neither row is flagged "N", a
            ' same-row paste is an error. Otherwise the answer comes from
            ' CheckIfDefaultGroupCanBePasted, which also supplies l, or from a message. Yes leaves
            ' "", No gives "UP" and Cancel gives "ERROR".
            If PresentGrid.TextMatrix(ShiftRow, 18) <> "N" Then                 'formula1 is 14 so that alltime entry is permited
                If PresentGrid.TextMatrix(PresentGrid.Row, 18) <> "N" Then          'col 17 to 18 modified taxcal8 change
                    If ShiftRow <> PresentGrid.Row Then
                        If Not NoMessage Then
                            If PresentGrid.TextMatrix(ShiftRow, 19) <> "" Then          'col 18 to 19 modified taxcal8 change
                                If CheckIfDefaultGroupCanBePasted(PresentGrid, ShiftRow, (PresentGrid.Row), l) Then
                                    If PresentGrid.TextMatrix(PresentGrid.Row, 18) = "H" Or PresentGrid.Row = l Then    'col 17 to 18 modified taxcal8 change
                                        MsgYesOrNo = vbYes
                                    Else
                                        MsgYesOrNo = vbNo
                                    End If
                                Else
                                    MsgErr = "395"
                                    MsgLeft = "group | link"
                                    MsgRight = "group |" & PresentGrid.TextMatrix(l, 4)
                                    MsgVar1 = ""
                                    MsgWelrezo(MsgErr, MsgLeft, MsgRight, MsgVar1)
                                    MsgYesOrNo = vbCancel
                                End If

                            Else
                                If PresentGrid.TextMatrix(PresentGrid.Row, 18) <> "H" Then  'col 17 to 18 modified taxcal8 change

                                    MsgErr = "396"
                                    MsgLeft = "link1 | link2"
                                    MsgRight = PresentGrid.TextMatrix(ShiftRow, 4) & "|" & PresentGrid.TextMatrix(PresentGrid.Row, 4)
                                    MsgVar1 = ""

                                    MsgYesOrNo = MsgWelrezo(MsgErr, MsgLeft, MsgRight, MsgVar1)
                                Else
                                    MsgYesOrNo = vbYes
                                End If
                            End If
                        Else
                            ' Without messages, MapVBYes forces the "UP" path. Otherwise
                            ' MsgYesOrNo keeps its default, so CopyIndex stays "".
                            If MapVBYes Then MsgYesOrNo = vbNo
                        End If
                        If MsgYesOrNo = vbNo Then
                            CopyIndex = "UP"
                        ElseIf MsgYesOrNo = vbCancel Then
                            CopyIndex = "ERROR"
                        End If
                    Else
                        CopyIndex = "ERROR"
                    End If
                Else

                    ' A target flagged "N" accepts the row only when the source's column 19 is
                    ' filled and the group check passes. If column 19 is empty, CopyIndex stays
                    ' "".
                    If PresentGrid.TextMatrix(ShiftRow, 19) <> "" Then          'col 18 to 19 modified taxcal8 change
                        If CheckIfDefaultGroupCanBePasted(PresentGrid, ShiftRow, (PresentGrid.Row), l) Then

                            CopyIndex = "UP"
                        Else
                            MsgErr = "395"
                            MsgLeft = "group | link"
                            MsgRight = "group |" & PresentGrid.TextMatrix(l, 4)
                            MsgVar1 = ""
                            MsgWelrezo(MsgErr, MsgLeft, MsgRight, MsgVar1)
                            CopyIndex = "ERROR"
                        End If
                    End If
                End If
            Else
                ' When the source row is flagged "N", only a silent call without MapVBYes pastes
                ' with "UP". Every other case pastes with "".
                If NoMessage = True Then
                    If Not MapVBYes Then
                        CopyIndex = "UP"
                    End If
                End If
            End If

            If CopyIndex <> "ERROR" Then
                ' Parentheses pass copies of ShiftRow and the target row, so TrailBalPasteRow
                ' cannot change them. RetString receives the index of the pasted row.
                TrailBalPasteRow((ShiftRow), (PresentGrid.Row), CopyIndex, RetString, Not NoMessage, BringAllCols, PresentGrid)
            End If
            ' With no returned index, the routine leaves early: ShiftIndex stays set and no
            ' recolouring or focus happens.
            If RetString = "" Then
                Exit Sub
            End If
            ' The selection is moved to the pasted row, found by its index, and reported through
            ' Return_ToRow. The original column is restored.
            PresentGrid.Row = FindIndexInTB(PresentGrid, RetString, "")
            Return_ToRow = PresentGrid.Row
            PresentGrid.Col = RowCol
        End If
        ShiftIndex = ""

        If UCase(Trim(getGridname(PresentGrid))) = UCase(Trim("MSFgTrialBal")) Then
            If dontCallColoringEvent = False Then
                ' Recolouring runs only for the main grid, keyed by the first character of an
                ' index. Pasting "3.1" onto "4.2" recolours "4" and then "3".
                colorUnlinked_event(Mid((msgIndex), 1, 1), False)
                If Mid((msgIndex), 1, 1) <> Mid((OldShiftIndex), 1, 1) Then
                    colorUnlinked_event(Mid((OldShiftIndex), 1, 1), False)
                End If
            End If
        End If

' Reached directly after message 398, so ShiftIndex is kept in that case.
GoToEnd:
        If PresentGrid.Visible = True Then
            PresentGrid.Focus()
        End If
        Exit Sub

LocalErr:
        msglog(Err.Description & Space(10) & "PasteRowTB")

    End Sub


    ''-------------------------------------------------------------------------------------------------------------------------------------------------/
    '' SUBROUTINE NAME : DepreciationCurrTaxBSPL
    ''
    '' DESCRIPTION     :
    ''                   Add the Idex  Currsbstrside to Find Substring Matching  In given Index and Show In Grid
    ''
    '' PARAMETER       : ByRef MsfgTBGrid  Trial Balanc Grid ,  DepStr : substring that is to be searched in indIndex
    ''                    DepINdex  full Index
    '' SIDE EFFECTS    : None
    ''
    ''-------------------------------------------------------------------------------------------------------------------------------------------------/

    Private Sub DepreciationCurrTaxBSPL(ByRef MsfgTBGrid As AxwingridCAERPV1.Axwingrid, ByRef DepStr As String, ByRef DepINdex As String)
        On Error GoTo LocalErr
        Dim Bucount As Boolean
        Dim BudLen As Integer
        Dim LocalDepIndex As String
        Dim L As Integer
        Dim IndexStr As String

        ' A blank name means nothing to move.
        If Trim(DepStr) = "" Then
            Exit Sub
        End If
        IndexStr = ""
        LocalDepIndex = ""
        For L = 8 To MsfgTBGrid.Rows - 1
            If IsNormalIndex(Trim(MsfgTBGrid.TextMatrix(L, 11))) Then 'SP-480
                Bucount = True
                ' Bucount is cleared only when "|index|" begins LocalDepIndex, that is, when it
                ' equals the first one-dot index recorded.
                If LocalDepIndex <> "" AndAlso InStr(1, LocalDepIndex, "|" & Trim(MsfgTBGrid.TextMatrix(L, 11)) & "|") = 1 Then
                    Bucount = False
                End If
                ' A row qualifies if it is linked to DepStr, compared without case. An unlinked
                ' row also qualifies when its column 10 appears as "|value|" in DepINdex.
                If Bucount = True And (UCase(Trim(MsfgTBGrid.TextMatrix(L, 22))) = UCase(DepStr) Or (InStr(1, Trim(DepINdex), "|" & Trim(MsfgTBGrid.TextMatrix(L, 10)) & "|", CompareMethod.Text) > 0 And Trim(MsfgTBGrid.TextMatrix(L, 22)) = "")) Then
                    ' BudLen counts the dots in the index. For example, "3.1.2" gives 5 - 3 = 2.
                    BudLen = Len(Trim(MsfgTBGrid.TextMatrix(L, 11))) - Len(Replace(Trim(MsfgTBGrid.TextMatrix(L, 11)), ".", ""))
                    If BudLen > 0 Then
                        ' IndexStr records every handled index, so an index met again later in the
                        ' scan is skipped.
                        If InStr(1, IndexStr, "|" & Trim(MsfgTBGrid.TextMatrix(L, 11)) & "|") = 0 Then
                            IndexStr = IndexStr & "|" & Trim(MsfgTBGrid.TextMatrix(L, 11)) & "|"
                            If BudLen = 2 Then
                                ' Two-dot rows are handed to MoveToGivenRow. L is stepped back so
                                ' the next pass reads row L again.
                                MoveToGivenRow(MsfgTBGrid, L, IndexStr, DepStr)
                                L = L - 1
                            ElseIf BudLen = 1 Then
                                ' One-dot rows are only recorded, never moved.
                                LocalDepIndex = LocalDepIndex & "|" & Trim(MsfgTBGrid.TextMatrix(L, 11)) & "|"
                            End If
                        End If
                    End If
                End If
            Else
                Exit For
            End If
        Next L

        Exit Sub

LocalErr:
        msglog(Err.Description & Space(10) & "DepreciationCurrTaxBSPL")

    End Sub

    '' 'L3 this function load the response name in the tb main grid if it is present in
    '' 'mapping result grid

    Private Sub LoadResNameFromNum(Optional ByRef CurrRow As Integer = -1)
        On Error GoTo LocalErr

        Dim TBCount As Integer
        Dim j As Integer
        Dim logdex As Integer
        Dim EndTbCount As Integer
        Dim ResName As String

        ' A CurrRow of -1 means every row from 8. Otherwise only that one row is checked, and it
        ' is still skipped if its index fails IsNormalIndex.
        If CurrRow <> -1 Then
            TBCount = CurrRow
            EndTbCount = CurrRow
        Else
            TBCount = 8
            EndTbCount = MSFgTrialBal.Rows - 1
        End If
        For j = TBCount To EndTbCount

            If IsNormalIndex(Trim(MSFgTrialBal.TextMatrix(j, 11))) Then 'SP-480
                ResName = Trim(MSFgTrialBal.TextMatrix(j, 22))

                ' Only rows that carry a linked name and are not flagged "H" in column 18 are
                ' looked up.
                If ResName <> "" And UCase(Trim(MSFgTrialBal.TextMatrix(j, 18))) <> "H" Then               'col 17 to 18 modified taxcal8 change


                    For logdex = 8 To MsfgMappingRes.Rows - 1
                        ' The first case-insensitive name match copies the mapping grid's column 7
                        ' into column 27. Clearing ResName marks the name as found.
                        If UCase(Trim(MsfgMappingRes.TextMatrix(logdex, 0))) = UCase(Trim(ResName)) Then
                            MSFgTrialBal.TextMatrix(j, 27) = Trim(MsfgMappingRes.TextMatrix(logdex, 7))


                            ResName = ""
                            Exit For
                        End If

                    Next
                    ' A name missing from the mapping grid sends the row to
                    ' delete_put_Final_ac_links.
                    If ResName <> "" Then delete_put_Final_ac_links(j, True)
                End If
            Else
                Exit For
            End If
        Next
        Exit Sub
LocalErr:

        msglog(Err.Description & Space(10) & "LoadResNameFromNum")
    End Sub

End Class
