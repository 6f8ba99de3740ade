' Builds and checks the trial-balance grid MSFgTrialBal against the master rows held in
' msfgmainsdf. InsertLedgerUnderSpecifiedGroup finds a ledger's parent in the master rows and
' calls InsertGroupIfNotPresent. That function recurses up the parent chain and returns the grid
' row of the group, adding any missing groups on the way, so the ledger can be inserted beneath
' it. SearchParticularsInTbGrid is the lookup that keeps groups from being added twice. Other
' routines collapse the top-level heads, vet keystrokes for amount text boxes, and scan a BS or PL
' grid for negative amounts. Each routine logs any error through msglog with its own name and then
' returns.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Collapses every top-level head in the grid and, when called from an edit, reapplies the
    ''' current row view. The user's selected row is saved first because the loop moves
    ''' MSFgTrialBal.Row to each head it collapses.
    ''' </summary>
    Private Sub CollapseExpandLevel1(Optional ByRef fromEditProc As Boolean = False)
        'collapes the level 1 part tht is header 1 of collapse
        On Error GoTo err_handler
        Dim Row As Integer
        Dim ctr As Integer
        Dim IndexValue As Double
        Dim tbindexval As String
        Dim Actrow As Integer
        Dim TempCtr As Integer
        Dim ArgColNo As Short
        Dim rettval As String

        Actrow = MSFgTrialBal.Row
        ArgColNo = CShort(Me.MSFgTrialBal.get_TextMatrix(1, 2))

        ' Data rows start at row 8; SearchParticularsInTbGrid scans from the same row.
        For Row = 8 To MSFgTrialBal.Rows - 1
            tbindexval = Trim(MSFgTrialBal.get_TextMatrix(Row, 11))
            ' An index in column 11 with no "." marks a top-level head. Only heads with index 3,
            ' 4, 5 or 6 are collapsed. A blank or non-numeric index makes CDbl raise an error,
            ' which jumps to the handler and skips the remaining rows and the view reset.
            If InStr(tbindexval, ".") = 0 Then
                If CDbl(tbindexval) = 3 Or CDbl(tbindexval) = 4 Or CDbl(tbindexval) = 5 Or CDbl(tbindexval) = 6 Then
                    MSFgTrialBal.Row = Row
                    ' TreeHandler and CollapseGrp act on the row just selected, so
                    ' MSFgTrialBal.Row must be set before these calls.
                    TreeHandler(Me.MSFgTrialBal, 0, 0, False)
                    TreeHandler(Me.MSFgTrialBal, 0, 0, False)
                    CollapseGrp(Row, MSFgTrialBal)
                End If
            End If
        Next
        ' Restoring the saved row makes the view checks below test the user's row, not the last
        ' head collapsed.
        MSFgTrialBal.Row = Actrow
        IndexValue = Me.MSFgTrialBal.CellTop
        If fromEditProc = True Then
            ' RowViews 0 reapplies the show-all view. RowViews 2 refreshes the group view only
            ' when the current row is a group ("Y" in column 18). RowViews 1 refreshes the ledger
            ' view only when it is a ledger ("N").
            If RowViews = 0 Then
                Call mnuviewall_Click()
            Else
                If RowViews = 2 And MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18) = "Y" Then
                    Call mnuGrp_Click()
                ElseIf RowViews = 1 And MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
                    Call mnuLdgr_Click()
                End If
            End If
        End If
        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "CollapseExpandLevel1", False, True)
    End Sub

    ''' <summary>
    ''' Menu handler that only forwards to mnuSignDet_Click_event, adding error logging around it.
    ''' </summary>
    Private Sub mnuSignDetBsPl_Click()
        On Error GoTo err_hadler
        mnuSignDet_Click_event()
        Exit Sub
err_hadler:
        Call msglog(Err.Description & Space(10) & "mnuSignDetBsPl_Click", False, True)
    End Sub

    ''' <summary>
    ''' Places one ledger named PL_Particulars into the grid under its master parent group, creating
    ''' that group chain first if needed. Only the first master row whose name matches and whose
    ''' type is LED is used. If none matches, the grid is left unchanged.
    ''' </summary>
    Private Sub InsertLedgerUnderSpecifiedGroup(ByRef master_start As Integer, ByRef master_end As Integer, ByRef PL_Particulars As String, ByRef Crvalue As Double, ByRef DrValue As Double, ByRef MainGroup_type As String, ByRef nature_group_col As Integer)
        On Error GoTo err_handler
        Dim particulars_colno, pareent_coloumn As Integer
        Dim parent, ParentHeading As String
        Dim type_col As Integer
        Dim i As Integer
        Dim Returned_ind As Integer

        ' Master columns are found by header text in row master_start, so master_start must be the
        ' header row and the data rows follow it up to master_end.
        particulars_colno = getcolnum("NAME=", msfgmainsdf, master_start, "True", False)
        type_col = getcolnum("grptype", msfgmainsdf, master_start, "True", False)
        ' When IsTallyPrime is set, the parent column is matched by the shorter header text
        ' "<PARENT"; otherwise it needs the full "<PARENT>".
        If IsTallyPrime = True Then
            pareent_coloumn = getcolnum("<PARENT", msfgmainsdf, master_start, "True", False)
        Else
            pareent_coloumn = getcolnum("<PARENT>", msfgmainsdf, master_start, "True", False)
        End If

        For i = master_start + 1 To master_end
            If UCase(PL_Particulars) = UCase(msfgmainsdf.get_TextMatrix(i, particulars_colno)) And UCase(msfgmainsdf.get_TextMatrix(i, type_col)) = "LED" Then
                ParentHeading = Trim(msfgmainsdf.get_TextMatrix(i, pareent_coloumn))
                ' Returned_ind is the grid row of the parent group. Selecting it makes
                ' ToInsertLedger add the new ledger under that group, and the code then treats the
                ' row below the group as the new ledger.
                Returned_ind = InsertGroupIfNotPresent(master_start, master_end, ParentHeading, nature_group_col)
                MSFgTrialBal.Row = Returned_ind
                ToInsertLedger(MSFgTrialBal, False)
                Returned_ind = Returned_ind + 1
                MSFgTrialBal.set_TextMatrix(Returned_ind, 6, PL_Particulars)
                ' Removes the blank-group/ledger marker from column 21 so the row is no longer
                ' flagged as empty.
                MSFgTrialBal.set_TextMatrix(Returned_ind, 21, Replace(MSFgTrialBal.get_TextMatrix(Returned_ind, 21), "#BLNKGRPLDGR$YES|", ""))
                ' Credit goes to column 8 and debit to column 9, and only when positive, so a zero
                ' or negative amount leaves that cell as ToInsertLedger set it.
                If Crvalue > 0 Then
                    MSFgTrialBal.set_TextMatrix(Returned_ind, 8, CStr(Crvalue))
                End If
                If DrValue > 0 Then
                    MSFgTrialBal.set_TextMatrix(Returned_ind, 9, CStr(DrValue))
                End If
                ' Passes the new row's credit, debit and index (columns 8, 9, 11) on so the
                ' round-off grid reflects the inserted amounts.
                filling_msfgroundoff(MSFgTrialBal.get_TextMatrix(Returned_ind, 8), MSFgTrialBal.get_TextMatrix(Returned_ind, 9), MSFgTrialBal.get_TextMatrix(Returned_ind, 11), True, False)
                Exit For
            End If
        Next

        Exit Sub
err_handler:
        Call msglog(Err.Description & Space(10) & "InsertLedgerUnderSepcifiedGroup", False, True)
    End Sub

    ''' <summary>
    ''' Returns the grid row of group PL_Particulars, adding it and any missing ancestors when
    ''' absent. Example: if group "Sub A" has parent "Group B" and "Group B" has an empty parent,
    ''' "Group B" is appended at the end of the grid. "Sub A" is then inserted under it, and the row
    ''' of "Sub A" is returned.
    ''' </summary>
    Private Function InsertGroupIfNotPresent(ByRef master_start As Integer, ByRef master_end As Integer, ByRef PL_Particulars As String, ByRef nature_group_col As Integer) As Integer
        On Error GoTo err_handler
        Dim Particulars_Colno, pareent_coloumn As Integer
        Dim ParentHeading As String
        Dim type_col As Integer
        Dim i As Integer
        Dim Returned_ind As Integer
        Dim reserved_col As Integer

        ' An existing group row ("Y" in column 18) with the same name is reused, so repeated calls
        ' never add a duplicate group.
        Returned_ind = SearchParticularsInTbGrid(PL_Particulars)
        If Returned_ind = -1 Then
            reserved_col = getcolnum("RESERVEDNAME=", msfgmainsdf, master_start, "True", False)
            Particulars_Colno = getcolnum("NAME=", msfgmainsdf, master_start, "True", False)
            type_col = getcolnum("grptype", msfgmainsdf, master_start, "True", False)
            If IsTallyPrime = True Then
                pareent_coloumn = getcolnum("<PARENT", msfgmainsdf, master_start, "True", False)
            Else
                pareent_coloumn = getcolnum("<PARENT>", msfgmainsdf, master_start, "True", False)
            End If
            For i = master_start + 1 To master_end
                ' Only master rows typed GRP qualify here. Ledger rows with the same name are
                ' ignored.
                If UCase(PL_Particulars) = UCase(msfgmainsdf.get_TextMatrix(i, Particulars_Colno)) And UCase(msfgmainsdf.get_TextMatrix(i, type_col)) = "GRP" Then
                    ParentHeading = Trim(msfgmainsdf.get_TextMatrix(i, pareent_coloumn))
                    If ParentHeading <> "" Then
                        ' Recursion first ensures the parent exists and yields its row. Selecting
                        ' that row lets TOInsertSubGroupB add this group beneath it and return the
                        ' new row.
                        Returned_ind = InsertGroupIfNotPresent(master_start, master_end, ParentHeading, nature_group_col)
                        MSFgTrialBal.Row = Returned_ind
                        Returned_ind = TOInsertSubGroupB(MSFgTrialBal, False)
                        MSFgTrialBal.set_TextMatrix(Returned_ind, 6, PL_Particulars)
                        MSFgTrialBal.set_TextMatrix(Returned_ind, 21, Replace(MSFgTrialBal.get_TextMatrix(Returned_ind, 21), "#BLNKGRPLDGR$YES|", ""))
                        InsertGroupIfNotPresent = Returned_ind
                        Exit Function
                    ElseIf ParentHeading = "" Then  'some time parent will be "BSlliability" or "PLexpense etc so insert direct in grid
                        ' A group with no parent becomes a new row at the bottom of the grid. Its
                        ' reserved name goes in column 19 and its nature in column 20.
                        MSFgTrialBal.AddItem("")
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 19, msfgmainsdf.get_TextMatrix(i, reserved_col))
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 20, msfgmainsdf.get_TextMatrix(i, nature_group_col))
                        ' The head index is worked out from the nature in column 20. The pattern
                        ' "<index>.*" is passed to GetNewIndex to get the next free sub-index for
                        ' column 11.
                        Dim indexval As Short = CShort(getIndexForHead(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Rows - 1, 20)))
                        Dim tbindexval As String = CStr(indexval) & "."
                        Dim otherside As Integer
                        tbindexval = tbindexval & "*"
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 11, GetNewIndex(MSFgTrialBal, tbindexval, 11, otherside, -1))
                        ' Marking column 18 "Y" flags the row as a group, which lets
                        ' SearchParticularsInTbGrid find it on later calls.
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 18, "Y")
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 6, PL_Particulars)
                        MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Rows - 1, 21, Replace(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Rows - 1, 21), "#BLNKGRPLDGR$YES|", ""))
                        InsertGroupIfNotPresent = MSFgTrialBal.Rows - 1
                        Exit Function
                    End If
                End If
            Next

        Else
            InsertGroupIfNotPresent = Returned_ind
            Exit Function
        End If

        Exit Function
err_handler:
        Call msglog(Err.Description & Space(10) & "InsertGroupIfNotPresent", False, True)
    End Function
    ''' <summary>
    ''' Matching on column 6 is case-insensitive and ignores surrounding spaces. Only group rows
    ''' ("Y" in column 18) count, and the first match from row 8 down wins.
    ''' </summary>
    Private Function SearchParticularsInTbGrid(ByRef PL_Particulars As String) As Integer
        'this will give the row number where the particulars ids found return -1 if grp is not present
        On Error GoTo err_handler
        Dim Flag As Boolean
        Dim row As Integer

        For row = 8 To MSFgTrialBal.Rows - 1
            If UCase(Trim(MSFgTrialBal.get_TextMatrix(row, 6))) = UCase(Trim(PL_Particulars)) And MSFgTrialBal.get_TextMatrix(row, 18) = "Y" Then
                Flag = True
                SearchParticularsInTbGrid = row
                Exit For
            End If
        Next
        If Flag = False Then
            SearchParticularsInTbGrid = -1
        Else
            SearchParticularsInTbGrid = row
        End If

        Exit Function
err_handler:
        Call msglog(Err.Description & Space(10) & "SearchParticularsInTbGrid", False, True)
    End Function

    ''' <summary>
    ''' Key filter for an amount text box, returning True when the key may be accepted. key holds
    ''' the character code, so 46 is "." and Asc(0) to Asc(9) span the digits "0" to "9".
    ''' </summary>
    Private Function CheckMaxLimitTb(ByVal txtAmount As System.Windows.Forms.TextBox, ByVal key As Integer, ByRef RoundOffToRsFlg As Boolean) As Boolean
        On Error GoTo err_handler
        CheckMaxLimitTb = True
        ' A decimal point is refused when amounts are rounded to whole rupees (RoundOffToRsFlg) or
        ' when the text already has one.
        If key = 46 Then
            If RoundOffToRsFlg = False Then
                If InStr(1, txtAmount.Text, ".") <> 0 Then
                    CheckMaxLimitTb = False
                End If
            Else
                CheckMaxLimitTb = False
            End If
        Else

            ' Every key other than "." or a digit is refused.
            If key < Asc(0) Or key > Asc(9) Then
                CheckMaxLimitTb = False
            Else

                ' Text longer than 15 characters takes no more digits.
                If Len(txtAmount.Text) > 15 Then
                    CheckMaxLimitTb = False
                Else
                    If InStr(1, txtAmount.Text, ".") > 0 Then
                        ' SelectionStart counts from 0 and InStr from 1, so this branch runs when
                        ' the caret is after the point. Example: for "12.34", InStr gives 3 and
                        ' the caret at 5 is not below it. Mid from 3 is ".34", length 3, so the
                        ' digit is refused, which caps decimals at two.
                        If Not txtAmount.SelectionStart < InStr(1, txtAmount.Text, ".") Then
                            If Not Len(Mid(txtAmount.Text, InStr(1, txtAmount.Text, "."))) < 3 Then
                                CheckMaxLimitTb = False
                            End If
                        Else
                            ' With the caret before the point, only the whole part is measured: a
                            ' digit is refused once that part is over 12 characters long.
                            If Len(Mid(txtAmount.Text, 1, InStr(1, txtAmount.Text, ".") - 1)) > 12 Then
                                CheckMaxLimitTb = False
                            End If
                        End If
                    Else
                        If Len(txtAmount.Text) > 12 Then
                            CheckMaxLimitTb = False
                        End If
                    End If
                End If

            End If

        End If


        Exit Function
err_handler:
        Call msglog(Err.Description & Space(10) & "CheckMaxLimitTb", False, True)
    End Function

    ''' <summary>
    ''' The scan starts at the first row carrying the "#NARRTEXT$" marker in either argument column.
    ''' If the last row tested lacks the marker, starting is -1 and the result stays 0.
    ''' </summary>
    Private Function CheckNegativeBal(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal GrdType As String) As Byte
        'GrdType can "PL" Or "BS"
        'Return 0 if both are  positive
        'Return 1 if CR is negative
        'Return 2 if DR is negative
        'Return 3 if both are negative
        'Meant :-to check the negative drops in deatil view
        On Error GoTo err_handler
        Dim AmtCol1 As Integer
        Dim AmtCol2 As Integer
        Dim MainAmtCol1 As Integer
        Dim MainAmtCol2 As Integer
        Dim TBIndexCol1 As Integer
        Dim TBIndexCol2 As Integer
        Dim NegFlg As Byte
        Dim row As Integer
        Dim starting As Integer

        CheckNegativeBal = 0
        If UCase(Trim(GrdType)) = "PL" Then
            AmtCol1 = PLAmtCol1
            AmtCol2 = PLAmtCol2
            MainAmtCol1 = PLMainamtCol1
            MainAmtCol2 = PLMainamtCol2
            TBIndexCol1 = PLTBIndexCol1
            TBIndexCol2 = PLTBIndexCol2
            For row = 0 To msfg1.Rows - 1
                If InStr(1, msfg1.get_TextMatrix(row, PLArgCol1), "#NARRTEXT$", CompareMethod.Text) > 0 Or InStr(1, msfg1.get_TextMatrix(row, PLArgCol2), "#NARRTEXT$", CompareMethod.Text) > 0 Then
                    starting = row
                    Exit For
                Else
                    starting = -1
                End If
            Next
        Else
            AmtCol1 = BSAmtCol1
            AmtCol2 = BSAmtCol2
            MainAmtCol1 = BSMainamtCol1
            MainAmtCol2 = BSMainamtCol2
            TBIndexCol1 = BSTBIndexCol1
            TBIndexCol2 = BSTBIndexCol2
            For row = 0 To msfg1.Rows - 1 'BS
                If InStr(1, msfg1.get_TextMatrix(row, BSArgCol1), "#NARRTEXT$", CompareMethod.Text) > 0 Or InStr(1, msfg1.get_TextMatrix(row, BSArgCol2), "#NARRTEXT$", CompareMethod.Text) > 0 Then
                    starting = row
                    Exit For
                Else
                    starting = -1
                End If
            Next
        End If

        If starting <> -1 Then
            For row = starting To msfg1.Rows - 1
                ' NegFlg adds 1 when the first side's amount or main amount is negative and 2 when
                ' the second side's is, so 3 means both sides.
                NegFlg = 0
                If Val(GetNegetiveAmt(msfg1.get_TextMatrix(row, AmtCol1), True)) < 0 Then
                    NegFlg = 1
                ElseIf Val(GetNegetiveAmt(msfg1.get_TextMatrix(row, MainAmtCol1), True)) < 0 Then
                    NegFlg = 1
                End If

                If Val(GetNegetiveAmt(msfg1.get_TextMatrix(row, AmtCol2), True)) < 0 Then
                    NegFlg = NegFlg + 2
                ElseIf Val(GetNegetiveAmt(msfg1.get_TextMatrix(row, MainAmtCol2), True)) < 0 Then
                    NegFlg = NegFlg + 2
                End If
                If NegFlg > 0 Then
                    If UCase(Trim(GrdType)) = "PL" Then
                        If NegFlg = 1 Or NegFlg = 3 Then
                            ' Each negative side is classified by its index prefix. For PL, "5."
                            ' adds 1 and "6." adds 2. The guards keep each value from being added
                            ' twice, so the result only takes 0 to 3.
                            If InStr(1, msfg1.get_TextMatrix(row, TBIndexCol1), CStr(5) & ".") = 1 And CheckNegativeBal <> 1 Then 'expense
                                CheckNegativeBal = CheckNegativeBal + 1
                            ElseIf InStr(1, msfg1.get_TextMatrix(row, TBIndexCol1), CStr(6) & ".") = 1 And CheckNegativeBal <> 2 Then 'income
                                CheckNegativeBal = CheckNegativeBal + 2
                            End If
                        End If
                        If NegFlg = 2 Or NegFlg = 3 Then
                            If InStr(1, msfg1.get_TextMatrix(row, TBIndexCol2), CStr(5) & ".") = 1 And CheckNegativeBal <> 1 Then 'expense
                                CheckNegativeBal = CheckNegativeBal + 1
                            ElseIf InStr(1, msfg1.get_TextMatrix(row, TBIndexCol2), CStr(6) & ".") = 1 And CheckNegativeBal <> 2 Then 'income
                                CheckNegativeBal = CheckNegativeBal + 2
                            End If
                        End If
                    Else
                        ' For BS the same scheme uses "3." for 1 and "4." for 2.
                        If NegFlg = 1 Or NegFlg = 3 Then
                            If InStr(1, msfg1.get_TextMatrix(row, TBIndexCol1), CStr(3) & ".") = 1 And CheckNegativeBal <> 1 Then 'lib
                                CheckNegativeBal = CheckNegativeBal + 1
                            ElseIf InStr(1, msfg1.get_TextMatrix(row, TBIndexCol1), CStr(4) & ".") = 1 And CheckNegativeBal <> 2 Then 'assets
                                CheckNegativeBal = CheckNegativeBal + 2
                            End If
                        End If
                        If NegFlg = 2 Or NegFlg = 3 Then
                            If InStr(1, msfg1.get_TextMatrix(row, TBIndexCol2), CStr(3) & ".") = 1 And CheckNegativeBal <> 1 Then 'lib
                                CheckNegativeBal = CheckNegativeBal + 1
                            ElseIf InStr(1, msfg1.get_TextMatrix(row, TBIndexCol2), CStr(4) & ".") = 1 And CheckNegativeBal <> 2 Then 'assets
                                CheckNegativeBal = CheckNegativeBal + 2
                            End If
                        End If
                    End If
                    ' Once both kinds are found the answer cannot change, so the scan stops early.
                    If CheckNegativeBal = 3 Then
                        Exit Function
                    End If
                End If
            Next
        End If

        Exit Function
err_handler:
        Call msglog(Err.Description & Space(10) & "CheckNegativeBal", False, True)
    End Function

End Class
