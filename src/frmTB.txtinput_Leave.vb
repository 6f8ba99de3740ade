' Commits the floating text box editor back into the trial balance grid when the box loses focus.
' Rows 3 and 4 of the edited column act as type markers: "L" over "N" marks an amount cell, and a
' non-empty marker over "A" marks a text cell. Amount edits are formatted and stored, then can
' trigger adjustment-entry syncing, round-off, totals, recolouring and a map refresh. Name edits
' check for duplicates, rename linked entries, or blank the row. Form-level state (oldrow, oldcol,
' oldval, LostFocusFlag, ExitRowColChange) is shared with other handlers, and this handler clears
' or restores it.
Imports VB = Microsoft.VisualBasic
Imports DTPickerDateTime.clsDateTime
Imports ADODB
Imports DTPickerDateTime
Imports Randnumber

Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	

	Private Sub txtinput_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtinput.Leave
		On Error GoTo err_handler
		Dim COMSAVE As Integer
		Dim ROWSAVE As Integer
		' The cursor position is saved so it can be put back at the end. A rejected duplicate name
		' overwrites these values with the edited cell, so the cursor returns there.
		COMSAVE = MSFgTrialBal.Col
		ROWSAVE = MSFgTrialBal.Row
		
		Dim strInput As String
		Dim tmp_bs As String
		Dim savesortdtl As Boolean
		Dim pl_app_conv As Boolean
		Dim intIndex2 As Integer
		Dim tmpoldVal As String

		Dim oldDebitVal, oldCreditVal As Integer
		Dim RoundingStr As Boolean

		' The caller's ExitRowColChange value is kept so it can be restored after this handler's
		' own cursor moves.
		savesortdtl = ExitRowColChange
		
		' Picks the debit and credit column pair. Editing column 9 gives 8 and 9 with RoundingStr
		' False; editing column 2 gives 1 and 2 with RoundingStr True. For any other column both
		' stay 0, so the debit/credit checks below never match.
		If oldcol = 8 Or oldcol = 9 Then 'for live col 8,9
			oldDebitVal = 8
			oldCreditVal = 9
			RoundingStr = False
        ElseIf oldcol = 1 Or oldcol = 2 Then 'for old col 1,2
			oldDebitVal = 1
			oldCreditVal = 2
			RoundingStr = True
		End If
		
		' Runs at most once per armed edit. Clearing the flag at once makes a repeated Leave exit
		' here without touching the grid.
		If LostFocusFlag = False Then Exit Sub
		LostFocusFlag = False
		txtinput.Text = Replace(txtinput.Text, vbCrLf, "")
		If MSFgTrialBal.TextMatrix(3, oldcol) = "L" Then
			If MSFgTrialBal.TextMatrix(4, oldcol) = "N" Then 'new pro
				' Val keeps only a leading number, so "12abc" is stored as "12" and non-numeric
				' text as "0".
				strInput = Val(txtinput.Text)
				If oldcol = oldDebitVal Or oldcol = oldCreditVal Then
					' When a debit or credit amount really changes, a marker is written into cell
					' (5,12) of the main form's grid.
					If MSFgTrialBal.TextMatrix(oldrow, oldcol) <> CheckForDecimal(strInput, False, "") Then
						frmmain.msfg1.TextMatrix(5, 12) = "XITR"
					End If
				End If
				' A zero amount is stored as an empty cell rather than a formatted zero.
				If strInput <> "0" Then
					MSFgTrialBal.TextMatrix(oldrow, oldcol) = CheckForDecimal(strInput, False, "")
				Else
					MSFgTrialBal.TextMatrix(oldrow, oldcol) = ""
				End If
				
				' Follow-up work runs only for rows whose column 11 index passes IsNormalIndex and
				' whose value differs from oldval.
				If IsNormalIndex(MSFgTrialBal.TextMatrix(oldrow, 11)) Then
					If oldval <> MSFgTrialBal.TextMatrix(oldrow, oldcol) Then
						' The "DIFFERENCE IN TRIAL BALANCE" row and index "9.4" are excluded from
						' adjustment and round-off processing.
						If (UCase(Trim(MSFgTrialBal.TextMatrix(oldrow, 4))) <> "DIFFERENCE IN TRIAL BALANCE") And (Trim(MSFgTrialBal.TextMatrix(oldrow, 11)) <> "9.4") Then
							ExitRowColChange = True
							' The round-off grid is emptied to two columns and no rows before
							' being filled for this row.
							msfgroundoff.Cols = 2
							msfgroundoff.Rows = 0
							' The adjustment-entry amount is re-added only for the columns 8/9
							' pair, and only when the row's column 21 argument string carries that
							' key.
							If RoundingStr = False Then 'not be done in PY col
								tmp_bs = ADJENTRYAMT
								If getArgColVal(tmp_bs, MSFgTrialBal.TextMatrix(oldrow, 21)) <> "" Then
									MsgWelrezo("321", "", "", "")
									AddAdjustmentEntryAmtToTBRow(MSFgTrialBal, oldrow)
								End If
							End If
							' Profit/loss rows skip round-off. Other rows pass their debit, credit
							' and index to filling_msfgroundoff, then trial_msfgroundoff applies
							' the result.
							If IsProfitLossRow(MSFgTrialBal, MSFgTrialBal.TextMatrix(oldrow, 11), oldrow, True) Then
							Else
								filling_msfgroundoff(MSFgTrialBal.TextMatrix(oldrow, oldDebitVal), MSFgTrialBal.TextMatrix(oldrow, oldCreditVal), MSFgTrialBal.TextMatrix(oldrow, 11), True, False)
								trial_msfgroundoff(MSFgTrialBal, RoundOffToRs, RoundingStr)
							End If
						End If
						' Totals are recomputed with the routine that matches the edited column
						' pair.
						If RoundingStr = False Then
							trailbal_total(MSFgTrialBal, False)
						Else
							OldTotalYRCH(MSFgTrialBal)
						End If
                        ' The grid is hidden while rows are recoloured by the first character of
                        ' the index.
                        MSFgTrialBal.Visible = False
                        colorUnlinked_event(Mid(MSFgTrialBal.TextMatrix(oldrow, 11), 1, 1), False)
						MSFgTrialBal.Visible = True
						
						ExitRowColChange = False
						' The column 15 value is passed on to refresh the matching node in the map
						' tree.
						tmp_bs = MSFgTrialBal.TextMatrix(oldrow, 15)
						setMapValue_thisIndx(frmTBMap.MSFgTree, MSFgTrialBal, -1, "", tmp_bs)
					End If
					oldval = ""
				End If
				' find_nature runs for every amount edit, changed or not.
				find_nature(MSFgTrialBal.TextMatrix(oldrow, 20), oldrow, MSFgTrialBal)
			End If
            ElseIf MSFgTrialBal.TextMatrix(3, oldcol) <> "" Then
                If MSFgTrialBal.TextMatrix(4, oldcol) = "A" Then

                    strInput = Trim(txtinput.Text)

                    ' Name edits are column 6, or column 4 when that column is visible.
                    If oldcol = 6 Or (MSFgTrialBal.ColWidth(4) > 0 And oldcol = 4) Then
                        ' A row flagged as a blank group/ledger counts as having no name, so any
                        ' typed name is a change.
                        If getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(oldrow, 21)) = "YES" Then
                            tmpoldVal = ""
                        Else
                            tmpoldVal = UCase(MSFgTrialBal.TextMatrix(oldrow, 4))
                        End If

                        ' The comparison ignores case, so "Cash" over "CASH" does nothing.
                        If tmpoldVal <> UCase(strInput) Then

                            If Trim(strInput) <> "" Then
                                ' A result of -1 means no duplicate name exists. Any other result
                                ' shows message 322 and keeps the cursor on this cell.
                                intIndex2 = CheckForSameString(strInput, 4, MSFgTrialBal.TextMatrix(oldrow, 18), oldrow, "")
                                If intIndex2 = -1 Then
                                    If Trim(oldval) <> "" Then
                                        ReplaceLedgerAdjustEntry(MsfgClosingEntry, oldval, strInput, oldrow, False)
                                    End If
                                    ' Naming a blank group row sets pl_app_conv, which later asks
                                    ' for an empty ledger row.
                                    If getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(oldrow, 21)) = "YES" Then
                                        If MSFgTrialBal.TextMatrix(oldrow, 18) = "Y" Then
                                            pl_app_conv = True
                                        End If
                                    End If
                                    renamPLapprIfLdgrRenamed(MSFgTrialBal, oldrow, strInput)

                                    ' When column 26 is visible, a renamed group (column 18 "Y")
                                    ' is also renamed in the parent links, starting from the next
                                    ' row.
                                    If MSFgTrialBal.ColWidth(26) > 0 Then
                                        If MSFgTrialBal.TextMatrix(oldrow, 18) = "Y" Then
                                            LoadParentGrid = 1
                                            RenameGrpNameInParentlink(oldrow + 1, Trim(strInput), MSFgTrialBal.TextMatrix(oldrow, 11))
                                        End If
                                    End If

                                    If MSFgTrialBal.ColWidth(4) > 0 Then
                                        ' A blank ledger whose next row has a different index
                                        ' first character is the last of its block, so an empty
                                        ' row is requested.
                                        If (MSFgTrialBal.TextMatrix(oldrow, 18) = "N" And (Mid(MSFgTrialBal.TextMatrix(oldrow + 1, 11), 1, 1) <> Mid(MSFgTrialBal.TextMatrix(oldrow, 11), 1, 1))) And getArgColVal("BLNKGRPLDGR", MSFgTrialBal.TextMatrix(oldrow, 21)) = "YES" Then
                                            pl_app_conv = True
                                        End If
                                    End If

                                    ' Column 6 holds the column 3 prefix followed by the name,
                                    ' while column 4 holds the bare name.
                                    MSFgTrialBal.TextMatrix(oldrow, 6) = MSFgTrialBal.TextMatrix(oldrow, 3) & Trim(strInput)
                                    MSFgTrialBal.TextMatrix(oldrow, 4) = Trim(strInput)

                                    ' Once the row has a name, the blank marker is removed from
                                    ' its argument string.
                                    MSFgTrialBal.TextMatrix(oldrow, 21) = Replace(MSFgTrialBal.TextMatrix(oldrow, 21), "#BLNKGRPLDGR$YES|", "")
                                    trailbal_appearence(oldrow, False)
                                    FillStockArg(MSFgTrialBal, oldrow, oldrow, False)
                                Else
                                    MsgWelrezo("322", "", "", "")
                                    trailbal_appearence(oldrow, False)
                                    COMSAVE = oldcol
                                    ROWSAVE = oldrow
                                End If
                            Else
                                ' Clearing a name is refused while the row holds amounts: columns
                                ' 8/9 give messages 323/324 and columns 1/2 give 325/326, chosen
                                ' by ledger or group. The display text is then rebuilt from the
                                ' unchanged name.
                                If Val(MSFgTrialBal.TextMatrix(oldrow, 8)) > 0 Or Val(MSFgTrialBal.TextMatrix(oldrow, 9)) > 0 Then
                                    If UCase(Trim(MSFgTrialBal.TextMatrix(oldrow, 18))) = "N" Then
                                        MsgWelrezo("323", "", "", "")
                                    ElseIf UCase(Trim(MSFgTrialBal.TextMatrix(oldrow, 18))) = "Y" Then
                                        MsgWelrezo("324", "", "", "")
                                    End If
                                    MSFgTrialBal.TextMatrix(oldrow, 6) = MSFgTrialBal.TextMatrix(oldrow, 3) & MSFgTrialBal.TextMatrix(oldrow, 4)
                                ElseIf Val(MSFgTrialBal.TextMatrix(oldrow, 1)) > 0 Or Val(MSFgTrialBal.TextMatrix(oldrow, 2)) > 0 Then
                                    If UCase(Trim(MSFgTrialBal.TextMatrix(oldrow, 18))) = "N" Then
                                        MsgWelrezo("325", "Replace", VB.Replace(ShowPYStr, "&", ""), "")
                                    ElseIf UCase(Trim(MSFgTrialBal.TextMatrix(oldrow, 18))) = "Y" Then
                                        MsgWelrezo("326", "Replace", VB.Replace(ShowPYStr, "&", ""), "")
                                    End If

                                    MSFgTrialBal.TextMatrix(oldrow, 6) = MSFgTrialBal.TextMatrix(oldrow, 3) & MSFgTrialBal.TextMatrix(oldrow, 4)
                                Else
                                    If MSFgTrialBal.TextMatrix(oldrow, 18) = "N" Then
                                        ' With no amounts, a ledger still used in adjustment
                                        ' entries is refused with message 327. Otherwise it
                                        ' becomes blank and gets the marker, which is added only
                                        ' once.
                                        If LedgerPresentInAdjustEntry(MSFgTrialBal.TextMatrix(oldrow, 4), (oldrow)) = True Then
                                            MsgWelrezo("327", "", "", "")
                                            MSFgTrialBal.TextMatrix(oldrow, oldcol) = MSFgTrialBal.TextMatrix(oldrow, 3) & MSFgTrialBal.TextMatrix(oldrow, 4)
                                        Else
                                            MSFgTrialBal.TextMatrix(oldrow, oldcol) = MSFgTrialBal.TextMatrix(oldrow, 3) & Trim(strInput)
                                            MSFgTrialBal.TextMatrix(oldrow, 4) = Trim(strInput)

                                            If InStr(1, MSFgTrialBal.TextMatrix(oldrow, 21), "#BLNKGRPLDGR$YES|") = 0 Then
                                                MSFgTrialBal.TextMatrix(oldrow, 21) = MSFgTrialBal.TextMatrix(oldrow, 21) & "#BLNKGRPLDGR$YES|"
                                            End If
                                        End If
                                    Else
                                        ' A blank group gets the same treatment and is also
                                        ' blanked in the parent links when column 26 is visible.
                                        MSFgTrialBal.TextMatrix(oldrow, oldcol) = MSFgTrialBal.TextMatrix(oldrow, 3) & Trim(strInput)
                                        MSFgTrialBal.TextMatrix(oldrow, 4) = Trim(strInput)
                                        If InStr(1, MSFgTrialBal.TextMatrix(oldrow, 21), "#BLNKGRPLDGR$YES|") = 0 Then
                                            MSFgTrialBal.TextMatrix(oldrow, 21) = MSFgTrialBal.TextMatrix(oldrow, 21) & "#BLNKGRPLDGR$YES|"
                                        End If
                                        If MSFgTrialBal.ColWidth(26) > 0 Then
                                            LoadParentGrid = 1
                                            RenameGrpNameInParentlink(oldrow + 1, MSFgTrialBal.TextMatrix(oldrow, 4), MSFgTrialBal.TextMatrix(oldrow, 11))
                                        End If
                                    End If
                                    trailbal_appearence(oldrow, False)
                                    FillStockArg(MSFgTrialBal, oldrow, oldrow, False)
                                End If
                            End If
                            ' The menu captions decide which blank row to add. The blank-groups
                            ' setting wins over the blank-ledgers one, and pl_app_conv applies
                            ' only when neither is active.
                            If mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = RemoveBlnkGrp_Cap Then
                                GetEmptyRow(oldrow, "Y")
                            ElseIf mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = RemoveBlnkLedg_Cap Then
                                GetEmptyRow(oldrow, "N")
                            Else
                                If pl_app_conv = True Then
                                    GetEmptyRow(oldrow, "N")
                                End If
                            End If
                        Else
                            If Trim(strInput) = "" Then
                                trailbal_appearence(oldrow, False)
                            End If
                        End If
                    Else
                        ' Other text columns store the trimmed input directly.
                        MSFgTrialBal.TextMatrix(oldrow, oldcol) = strInput
                    End If
                ElseIf MSFgTrialBal.TextMatrix(4, oldcol) = "L" Then
                End If
            End If
		oldval = ""
		' The saved cursor is restored with ExitRowColChange set, and the caller's value is put
		' back afterwards.
		ExitRowColChange = True
		MSFgTrialBal.Col = COMSAVE
		MSFgTrialBal.Row = ROWSAVE
		txtinput.Text = ""
		txtinput.Visible = False
		ExitRowColChange = savesortdtl
		MSFgTrialBal.Focus()
		Exit Sub
		' On error, ExitRowColChange is set to False rather than restored, the cursor is not moved
		' back, and the message is logged with the handler name.
		err_handler: 
		oldval = ""
		txtinput.Visible = False
		ExitRowColChange = False
		msglog(Err.Description & Space(10) & "txtInput_LostFocus", False, True)
	End Sub
End Class
