' Restores a saved mapping from the main window's grid MDIItax.GrdTrBalMain(0) onto this form's
' MSFgTrialBal grid, and provides row-lookup helpers for those grids. RestoreSavedMapping pairs
' each current row with a saved row using the index kind, the codes in columns 4 and 18, and
' either the alternative name or the account category. It also checks tree parentage, then copies
' the mapping columns across. A second pass blanks columns 1 and 2 of saved rows that are left
' over. GetLinkedRow and CheckForSameString return the first row meeting their text criteria, or
' -1, and clearGrdColValues blanks one column; each routine reports errors through msglog rather
' than raising them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

	Private Sub RestoreSavedMapping(Optional ByVal FromXlImp As Boolean = False, Optional ByVal AvoidRoundoffClear As Boolean = False)
		
        On Error GoTo err1
		
		
        Dim firstrw As Integer
        Dim reason As String
        Dim rowA As Integer
        Dim rowB As Integer
        Dim BalcoverA As Integer
        Dim BalcoverB As Byte
        Dim ArgsetACode As String
        Dim ArgsetBCode As String
        Dim BannedA As String
        Dim BannedB As String
        Dim TempBool As Boolean
        Dim TempBool2 As Boolean
        ' If this cell of the tree grid isn't numeric, CShort raises, and the whole restore ends
        ' at err1 before any row is touched.
        firstrw = CShort(frmTBMap.MSFgTree.get_TextMatrix(1, 6))
        ' The round-off grid is emptied only when round-off values may be moved, so that the
        ' filling_msfgroundoff calls below rebuild it from scratch.
        If Not AvoidRoundoffClear Then msfgroundoff.Rows = 0

        ' FillStockArg runs over the saved grid's data rows (8 to last) before any of them is
        ' compared.
        FillStockArg(MDIItax.GrdTrBalMain(0), 8, MDIItax.GrdTrBalMain(0).Rows - 1, False)
        ' Data rows start at 8 in both grids; the rows above are not matched.
        For rowB = 8 To MSFgTrialBal.Rows - 1
            ' Normally only rows whose column 10 is blank are restored; an Excel import
            ' (FromXlImp) processes every row.
            If Trim(MSFgTrialBal.get_TextMatrix(rowB, 10)) = "" Or FromXlImp Then
                For rowA = 8 To MDIItax.GrdTrBalMain(0).Rows - 1
                    ' BalcoverB is reset for each saved candidate: 0 means a plain match, 1 means
                    ' a cross-category profit/loss match, and 2 means such a match whose values
                    ' were also moved.
                    BalcoverB = 0
                    ' A candidate must give the same IsNormalIndex result on column 11 as the
                    ' current row before its codes are compared.
                    If IsNormalIndex(MSFgTrialBal.get_TextMatrix(rowB, 11)) = IsNormalIndex(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 11)) Then
                        BannedB = Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 18))
                        ArgsetBCode = Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 4))
                        If UCase(Trim(ArgsetBCode)) = UCase(Trim(MSFgTrialBal.get_TextMatrix(rowB, 4))) And UCase(Trim(BannedB)) = UCase(Trim(MSFgTrialBal.get_TextMatrix(rowB, 18))) Then
                            TempBool = True
                            ' When the current row has an #ALTNAME$ tag, the ALTNAME values must
                            ' agree and the account category is not checked at all.
                            If InStr(1, Trim(MSFgTrialBal.get_TextMatrix(rowB, 21)), "#ALTNAME$", CompareMethod.Text) > 0 Then
                                If (UCase(Trim(getArgColVal("ALTNAME", Trim(MSFgTrialBal.get_TextMatrix(rowB, 21)))))) <> (UCase(Trim(getArgColVal("ALTNAME", Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 21)))))) Then TempBool = False
                            Else
                                ' Category check on column 20: A/L rows pair with A/L rows, and
                                ' I/E rows pair with I/E rows. Example: a current "A" row against
                                ' a saved "E" row is kept only if IsProfitLossRow accepts the
                                ' saved row, which then marks it with BalcoverB = 1.
                                If (UCase(Trim(MSFgTrialBal.get_TextMatrix(rowB, 20))) = "A" Or UCase(Trim(MSFgTrialBal.get_TextMatrix(rowB, 20))) = "L") Then
                                    If Not ((UCase(Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 20))) = "A") Or (UCase(Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 20))) = "L")) Then
                                        If Not IsProfitLossRow(MDIItax.GrdTrBalMain(0), MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 11), rowA, False) Then TempBool = False Else BalcoverB = 1
                                    End If
                                ElseIf (UCase(Trim(MSFgTrialBal.get_TextMatrix(rowB, 20))) = "I" Or UCase(Trim(MSFgTrialBal.get_TextMatrix(rowB, 20))) = "E") Then
                                    If Not ((UCase(Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 20))) = "I") Or (UCase(Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 20))) = "E")) Then
                                        If Not IsProfitLossRow(MDIItax.GrdTrBalMain(0), MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 11), rowA, False) Then TempBool = False Else BalcoverB = 1
                                    End If
                                End If
                            End If

                            If TempBool = True Then
                                ' Saved rows flagged "N" in column 18 hand their column 1 and 2
                                ' values to the current row. Those cells in the saved row are
                                ' blanked, so the same values cannot be moved twice.
                                If Not AvoidRoundoffClear Then 'Code to Clearoff Roundoff
                                    If UCase(Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 18))) = "N" Then
                                        If BalcoverB = 1 Then BalcoverB = 2
                                        MSFgTrialBal.set_TextMatrix(rowB, 1, Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 1)))
                                        MDIItax.GrdTrBalMain(0).set_TextMatrix(rowA, 1, "")

                                        MSFgTrialBal.set_TextMatrix(rowB, 2, Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 2)))
                                        MDIItax.GrdTrBalMain(0).set_TextMatrix(rowA, 2, "")
                                        ' Records the moved values against the current row's index
                                        ' so they appear in the round-off grid.
                                        filling_msfgroundoff(MSFgTrialBal.get_TextMatrix(rowB, 1), MSFgTrialBal.get_TextMatrix(rowB, 2), MSFgTrialBal.get_TextMatrix(rowB, 11), True, False)
                                    End If
                                End If
                                ' The values move before the tree check; a candidate that fails
                                ' parent_treeMatch may already have given up its column 1 and 2
                                ' values.
                                TempBool2 = parent_treeMatch(rowB, rowA)
                                If TempBool2 Then
                                    RestoreArgColFromGrdTrialBalMain(rowA, rowB)
                                    If Not FromXlImp Then
                                        ' A saved row mapped in column 10 supplies column 23 from
                                        ' its column 10, plus a #DEFAULT$YES| marker when its
                                        ' column 21 carries one. Otherwise the saved column 23 is
                                        ' used, and only if it is non-blank.
                                        If Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 10)) <> "" Then
                                            MSFgTrialBal.set_TextMatrix(rowB, 15, MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 15))
                                            MSFgTrialBal.set_TextMatrix(rowB, 23, MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 10))
                                            If InStr(1, MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 21), "#DEFAULT$YES|", CompareMethod.Text) > 0 Then MSFgTrialBal.set_TextMatrix(rowB, 23, MSFgTrialBal.get_TextMatrix(rowB, 23) & "#DEFAULT$YES|")
                                            MSFgTrialBal.set_TextMatrix(rowB, 16, MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 16))
                                            MSFgTrialBal.set_TextMatrix(rowB, 17, MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 17))
                                        Else
                                            If Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 23)) <> "" Then
                                                MSFgTrialBal.set_TextMatrix(rowB, 23, MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 23))
                                                MSFgTrialBal.set_TextMatrix(rowB, 15, MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 15))
                                                MSFgTrialBal.set_TextMatrix(rowB, 16, MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 16))
                                                MSFgTrialBal.set_TextMatrix(rowB, 17, MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 17))
                                            End If
                                        End If
                                    End If
                                    ' The first saved row that also passes the tree check ends the
                                    ' search for this current row.
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                    ' A cross-category profit/loss row whose values were moved also ends the
                    ' search, even though the tree check failed, so no later candidate overwrites
                    ' the values just taken.
                    If BalcoverB = 2 Then
                        Exit For
                    End If
                Next
                ' The progress bar advances once per current row that was processed, not per
                ' comparison.
                IncrmtProgressBar(pb1, 1, Nothing)
            End If
            TempBool2 = False
        Next rowB
        ' The second pass runs only for current rows still blank in column 10, and ignores
        ' FromXlImp. It repeats the index, code and category tests without the tree check.
        If Not AvoidRoundoffClear Then 'Code to Clearoff values of Roundoff
            For rowB = 8 To MSFgTrialBal.Rows - 1
                If Trim(MSFgTrialBal.get_TextMatrix(rowB, 10)) = "" Then
                    For rowA = 8 To MDIItax.GrdTrBalMain(0).Rows - 1
                        If IsNormalIndex(MSFgTrialBal.get_TextMatrix(rowB, 11)) = IsNormalIndex(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 11)) Then
                            BannedB = Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 18))

                            ArgsetBCode = Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 4))

                            If UCase(Trim(ArgsetBCode)) = UCase(Trim(MSFgTrialBal.get_TextMatrix(rowB, 4))) And (UCase(Trim(BannedB)) = UCase(Trim(MSFgTrialBal.get_TextMatrix(rowB, 18)))) Then
                                If UCase(Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 18))) = "N" Then
                                    TempBool = True
                                    If InStr(1, Trim(MSFgTrialBal.get_TextMatrix(rowB, 21)), "#ALTNAME$", CompareMethod.Text) > 0 Then
                                        If (UCase(Trim(getArgColVal("ALTNAME", Trim(MSFgTrialBal.get_TextMatrix(rowB, 21)))))) <> (UCase(Trim(getArgColVal("ALTNAME", Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 21)))))) Then TempBool = False
                                    Else
                                        If (UCase(Trim(MSFgTrialBal.get_TextMatrix(rowB, 20))) = "A" Or UCase(Trim(MSFgTrialBal.get_TextMatrix(rowB, 20))) = "L") Then
                                            If Not ((UCase(Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 20))) = "A") Or (UCase(Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 20))) = "L")) Then
                                                If Not IsProfitLossRow(MDIItax.GrdTrBalMain(0), MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 11), rowA, False) Then TempBool = False
                                            End If
                                        ElseIf (UCase(Trim(MSFgTrialBal.get_TextMatrix(rowB, 20))) = "I" Or UCase(Trim(MSFgTrialBal.get_TextMatrix(rowB, 20))) = "E") Then
                                            If Not ((UCase(Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 20))) = "I") Or (UCase(Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 20))) = "E")) Then
                                                If Not IsProfitLossRow(MDIItax.GrdTrBalMain(0), MDIItax.GrdTrBalMain(0).get_TextMatrix(rowA, 11), rowA, False) Then TempBool = False
                                            End If
                                        End If
                                    End If
                                    ' Only the first qualifying "N" saved row has its columns 1
                                    ' and 2 blanked; the other saved rows are left as they are.
                                    If TempBool Then
                                        MDIItax.GrdTrBalMain(0).set_TextMatrix(rowA, 1, "")
                                        MDIItax.GrdTrBalMain(0).set_TextMatrix(rowA, 2, "")
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next rowA
                End If
            Next rowB
        End If
        Exit Sub

err1:
        ' After an error, the remaining rows are not processed. Changes already made to both grids
        ' stay in place.
        Call msglog(Err.Description & Space(10) & "RestoreSavedMapping", False, True)
    End Sub
	
	Private Function GetLinkedRow(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal indexval As String, ByVal indexCol As Integer, ByVal desc As String, ByVal DescCol As Integer, ByVal mapDescCol As Integer) As Integer
        On Error GoTo ERR1
        ' Row 1, column 11 of the grid holds the number of the flag column checked below. Example:
        ' if it reads "25", column 25 is tested for "Y" or an "F/" prefix.
        Dim i As Integer, val1 As Integer = CInt(Val(msfg1.get_TextMatrix(1, 11)))
        GetLinkedRow = -1
        ' The scan starts at row 0, so header rows can match too; the first qualifying row wins.
        For i = 0 To msfg1.Rows - 1
            If UCase(Trim(indexval)) = UCase(Trim(msfg1.get_TextMatrix(i, indexCol))) Then
                ' The description matches either column as it stands, or with "*" appended.
                ' Example: desc "Cash*" matches a cell reading "Cash".
                If UCase(Trim(desc)) = UCase(Trim(msfg1.get_TextMatrix(i, DescCol))) Or UCase(Trim(desc)) = UCase(Trim(msfg1.get_TextMatrix(i, mapDescCol))) Or UCase(Trim(desc)) = UCase(Trim(msfg1.get_TextMatrix(i, DescCol))) & "*" Or UCase(Trim(desc)) = UCase(Trim(msfg1.get_TextMatrix(i, mapDescCol))) & "*" Then
                    ' And binds tighter than Or, so a flag starting with "F/" qualifies on its
                    ' own. A "Y" flag qualifies only when column 11 is neither blank nor "-".
                    If Not Trim(msfg1.get_TextMatrix(i, 11)) = "" And Not Trim(msfg1.get_TextMatrix(i, 11)) = "-" And Trim(msfg1.get_TextMatrix(i, val1)) = "Y" Or InStr(1, Trim(msfg1.get_TextMatrix(i, val1)), "F/", CompareMethod.Binary) = 1 Then
                        GetLinkedRow = i
                        Return GetLinkedRow
                    End If
                End If
            End If
        Next i
        Exit Function
ERR1:
        ' On error the result stays -1, as when nothing matches.
        Call msglog(Err.Description & Space(10) & "GetLinkedRow", False, True)
        Exit Function
    End Function

    Private Function CheckForSameString(ByVal tempstring As String, ByVal TempColumn As Integer, ByRef TempType As String, ByVal row1 As Integer, Optional ByVal Rowind As String = "") As Integer
        On Error GoTo ERR1


        Dim rowA As Integer
        Dim tempBoolAltName As Boolean

        Dim ArgAltName1 As String
        Dim ArgAltName2 As String
        CheckForSameString = -1
        ' With Rowind given, the text is cut before its last "(" and the character before it.
        ' Example: "Cash (12)" becomes "Cash". Text without "(" makes Mid raise, so the function
        ' returns -1 through ERR1.
        If Not Rowind = "" Then tempstring = Mid(tempstring, 1, InStrRev(tempstring, "(") - 2)
        For rowA = 8 To MSFgTrialBal.Rows - 1
            ' TempType is compared with an upper-cased cell, so callers must pass it in upper
            ' case.
            If TempType = UCase(Trim(MSFgTrialBal.get_TextMatrix(rowA, 18))) Then
                If UCase(tempstring) = UCase(Trim(MSFgTrialBal.get_TextMatrix(rowA, TempColumn))) Then

                    If row1 > 0 Then
                        ' When row1 carries an ALTNAME, a candidate is accepted only if its own
                        ' ALTNAME has the same part from the last "(" onward. Candidates without
                        ' an ALTNAME, or with a different suffix, are rejected through
                        ' tempBoolAltName.
                        If InStr(1, Trim(MSFgTrialBal.get_TextMatrix(row1, 21)), "#ALTNAME$", CompareMethod.Text) > 0 Then
                            If InStr(1, Trim(MSFgTrialBal.get_TextMatrix(rowA, 21)), "#ALTNAME$", CompareMethod.Text) > 0 Then
                                ArgAltName1 = UCase(Trim(getArgColVal("ALTNAME", Trim(MSFgTrialBal.get_TextMatrix(rowA, 21)))))
                                ArgAltName2 = UCase(Trim(getArgColVal("ALTNAME", Trim(MSFgTrialBal.get_TextMatrix(row1, 21)))))
                                ' An ALTNAME with no "(" gives InStrRev 0, and Mid raises on a
                                ' start of 0.
                                ArgAltName1 = Mid(ArgAltName1, InStrRev(ArgAltName1, "("))
                                ArgAltName2 = Mid(ArgAltName2, InStrRev(ArgAltName2, "("))
                                If (UCase(Trim(ArgAltName1))) = (UCase(Trim(ArgAltName2))) Then
                                    CheckForSameString = rowA
                                    Exit Function
                                End If
                            End If
                            tempBoolAltName = True
                        End If
                    End If

                    ' Without an ALTNAME condition, the candidate's column 11 must begin with
                    ' Rowind, unless Rowind is empty.
                    If (Not tempBoolAltName) AndAlso (Rowind = "" Or InStr(1, Trim(MSFgTrialBal.get_TextMatrix(rowA, 11)), Rowind, CompareMethod.Binary) = 1) Then
                        CheckForSameString = rowA
                        Exit Function
                    End If
                    ' The rejection flag is cleared so it applies only to the candidate just
                    ' tested.
                    tempBoolAltName = False
                End If
            End If
        Next rowA
        Exit Function
ERR1:
        Call msglog(Err.Description & Space(10) & "CheckForSameString", False, True)
        Exit Function
    End Function

    Private Sub clearGrdColValues(ByRef mapGrd As AxwingridCAERPV1.Axwingrid, ByRef valuecol As Byte, Optional ByRef FirstRw As Integer = 0)
        Dim row As Integer
        On Error GoTo ERR1
        ' With the default FirstRw of 0, header rows are blanked as well; callers pass a start row
        ' to keep them.
        For row = FirstRw To mapGrd.Rows - 1
            mapGrd.set_TextMatrix(row, valuecol, "")
        Next row
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "clearMapValues", False, True)
    End Sub
End Class
