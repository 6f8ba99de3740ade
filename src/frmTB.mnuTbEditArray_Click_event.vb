' Dispatches trial-balance edit-menu commands, identified by a tag string, on the MSFgTrialBal
' grid. The code first screens the tag: it unlocks the form when needed, then checks the current
' row against per-command rules using grid columns 4 (caption), 11 (index) and 18 (row kind). It
' then runs the matching handler. Paste commands rely on the form's ShiftRow and ShiftIndex state
' from an earlier cut, and delete commands reset ShiftRow. Errors are logged, not raised.
Imports AxwingridCAERPV1
Imports TelvaNix.ModFilter
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
	Private Sub mnuTbEditArray_Click_event(ByRef strtag As String)
		On Error GoTo ErrHandler
		If UCase(strtag) = "INSERTBLANKLEDGER" Then Exit Sub
		Dim j As Short
		Dim oldParent As String
		' Tags outside this list need UnlockWithMsg to succeed before anything else runs.
		If Not (UCase(strtag) = "FIND") And Not (UCase(strtag) = "ITRLINKS") And Not (UCase(strtag) = "FINALACCOUNTSLINK") And Not (UCase(strtag) = "INSERTGROUP") And Not (UCase(strtag) = "PARENTLINK") And Not (UCase(strtag) = "IMPRTFRMEXCEL") Then
			If Not UnlockWithMsg(Me, 1) Then Exit Sub
		End If
		' These comparisons use the tag exactly as given, not upper-cased, so only these exact
		' spellings skip the row checks below.
		If Not (strtag = "FIND") And Not (strtag = "AUTOINSRTBLNKLDGR") And Not (strtag = "AUTOINSRTBLNKGRPS") And Not (strtag = "INSERTGROUP") And Not (strtag = "ITRLINKS") And Not (strtag = "FINALACCOUNTSLINK") And Not (strtag = "ADJENTRY") And Not (strtag = "CUSTOMISE") And Not (strtag = "SIGNDET") And Not (strtag = "PARENTLINK") And Not (strtag = "CREATEDEFAULTACCOUNTS") And Not (strtag = "IMPRTFRMEXCEL") Then
			' Builds a plain caption from the menu text: literal "&&" is protected, single
			' accelerator "&" marks are removed, then the literal is restored, e.g. "P&&L &Link"
			' becomes "P&L Link".
			oldParent = Replace((mnuTbEditArray.Item(menu_index(mnuTbEditArray, strtag)).Text), "&&", "~*~")
			oldParent = Replace(oldParent, "&", "")
			oldParent = Replace(oldParent, "~*~", "&")
			' Rows marked "H" in column 18 allow only sort, paste, and group rename or delete.
			If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "H" And (UCase(strtag) <> "INSERTBLANKLEDGER" And UCase(strtag) <> "SORT" And UCase(strtag) <> "INSERT&PASTELEDGER") And UCase(strtag) <> "INSERT&PASTEGROUP" And UCase(strtag) <> "RENAMEGROUP" And UCase(strtag) <> "DELETEGROUP" Then
				MsgWelrezo("418", "MnuCaption", oldParent)
				SetBackFocus(MSFgTrialBal)
				Exit Sub
			End If

			If Not IsNormalIndex(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)) Then
				MsgWelrezo("419", "MnuCaption | text", oldParent & "|a Trial balance row")
				SetBackFocus(MSFgTrialBal)
				Exit Sub
			End If
			' The P&L appropriation row has a different caption in vertical layout. On that row
			' only link copy or paste, group cut, paste and sort are allowed.
			If ((UCase(Trim(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 4))) = UCase("P&L appropriation entries") And Not IsTBvertical) Or (UCase(Trim(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 4))) = UCase("P&L appropriation") And IsTBvertical)) And (UCase(strtag) <> "COPYITRLINK") And (UCase(strtag) <> "PASTEITRLINK") And (UCase(strtag) <> "CUTGROUP") And (UCase(strtag) <> "INSERT&PASTELEDGER") And (UCase(strtag) <> "SORT") And (UCase(strtag) <> "INSERT&PASTEGROUP") Then
				MsgWelrezo("419", "MnuCaption | text", oldParent & "| editable")
				SetBackFocus(MSFgTrialBal)
				Exit Sub
			End If
			' Column 18 is "Y" on group rows and "N" on ledger rows, so ledger commands are
			' refused on groups and group commands on ledgers.
			If (UCase(strtag) = "CUTLDGR" Or UCase(strtag) = "DELETELEDGER" Or UCase(strtag) = "RENAMELEDGER") And MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "Y" Then
				MsgWelrezo("421", "MnuCaption | group | Ledger", oldParent & "| group | Ledger")
				SetBackFocus(MSFgTrialBal)
				Exit Sub
			End If
			If (UCase(strtag) = "CUTGROUP" Or UCase(strtag) = "DELETEGROUP" Or UCase(strtag) = "RENAMEGROUP") And MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
				MsgWelrezo("421", "MnuCaption | group | Ledger", oldParent & "| Ledger | group")
				SetBackFocus(MSFgTrialBal)
				Exit Sub
			End If
			If (UCase(strtag) = "COPYITRLINK" Or UCase(strtag) = "PASTEITRLINK") And Not FinalAccountsLinks Then
				MsgWelrezo("423", "MnuCaption", oldParent)
				SetBackFocus(MSFgTrialBal)
				Exit Sub
			End If
		End If


		Select Case UCase(strtag)

			Case "AUTOINSRTBLNKLDGR"
				' Saves ExitRowColChange and Redraw, turns both off while the insert runs, then
				' restores them, so the grid neither repaints nor handles row changes mid-insert.
				Dim ExitRowColChangestatus, bStatus As Boolean
				ExitRowColChangestatus = ExitRowColChange
				bStatus = MSFgTrialBal.Redraw
				ExitRowColChange = False
				MSFgTrialBal.Redraw = False
				mnuInBnkLed_Click()
				ExitRowColChange = ExitRowColChangestatus
				' The follow-up runs only when column 4 is visible (non-zero width).
				If MSFgTrialBal.ColWidth(4) > 0 Then
					mnuLdgr_Click()
				End If
				MSFgTrialBal.Redraw = bStatus
			Case "AUTOINSRTBLNKGRPS"
				Dim ExitRowColChangestatus, bStatus As Boolean
				ExitRowColChangestatus = ExitRowColChange
				bStatus = MSFgTrialBal.Redraw
				ExitRowColChange = False
				MSFgTrialBal.Redraw = False
				mnuInBnkGrp_Click()
				ExitRowColChange = ExitRowColChangestatus
				' Also requires the menu caption to match InsertBlnkGrp_Cap, ignoring case and
				' surrounding spaces.
				If MSFgTrialBal.ColWidth(4) > 0 And Trim(UCase(mnuTbEditArray.Item(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text)) = Trim(UCase(InsertBlnkGrp_Cap)) Then
					mnuLdgr_Click()
				End If
				MSFgTrialBal.Redraw = bStatus

			Case "COPYITRLINK"
				If BlockFeatures("ITRDATAENTRY", returnTB_ITRFormname, True) Then Exit Sub
				' Column 10 holds the link. Copying needs that column visible and a non-empty
				' value in the current row.
				If MSFgTrialBal.ColWidth(10) > 0 Then
					If Not MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 10) = "" Then
						TB_copy(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 10))
					Else
						MsgWelrezo("424", "", "")
						SetBackFocus(MSFgTrialBal)
						Exit Sub
					End If
				Else
					MsgWelrezo("425", "", "")
				End If
			Case "PASTEITRLINK"
				If BlockFeatures("ITRDATAENTRY", returnTB_ITRFormname, True) Then Exit Sub
				' Paste needs copiedString to be non-empty.
				If Not copiedString = "" Then
					Dim ExitRowColChangestatus, bStatus As Boolean
					ExitRowColChangestatus = ExitRowColChange
					bStatus = MSFgTrialBal.Redraw
					ExitRowColChange = False
					MSFgTrialBal.Redraw = False
					TB_paste()
					ExitRowColChange = ExitRowColChangestatus
					MSFgTrialBal.Redraw = bStatus
				Else
					MsgWelrezo("426", "", "")
					SetBackFocus(MSFgTrialBal)
					Exit Sub
				End If
			Case "FIND"
				mnufind_Click()
			Case "SORT"
				mnuSortGroup_Click()
			Case "RENAMELEDGER"
				GridInputEvent(MSFgTrialBal, False, True)
			Case "CUTLDGR"

				mnucutrow_Click(False)
			Case "INSERT&PASTELEDGER"

				' The cut row must still be valid, have an index, and not be a group (column 18
				' "Y").
				If Not ShiftRowValid Or (ShiftIndex = "") Or UCase(Trim(MSFgTrialBal.TextMatrix(ShiftRow, 18))) = "Y" Then
					MsgWelrezo("427", "Ledger", "Ledger")
					SetBackFocus(MSFgTrialBal)
					Exit Sub
				End If

				Dim link, temp, childPLapprRow As Integer
				Dim confMsg As Boolean
				Dim Found As Boolean

				Found = False
				' link is the column-8 parent of the cut row. temp is the row found by searching
				' column 11 for the target row's index, and childPLapprRow is that row's parent.
				link = GetParentRow(MSFgTrialBal, ShiftRow, 8)
				temp = searchInGrid(MSFgTrialBal, MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11), 11)
				childPLapprRow = GetParentRow(MSFgTrialBal, temp, 8)

				' A cut P&L row may only go back under its own parent: link must equal the
				' target's parent or be the target row itself.
				If IsProfitLossRow(MSFgTrialBal, ShiftIndex, ShiftRow) Then
					If Not (link = childPLapprRow) And Not (link = MSFgTrialBal.Row) Then
						MsgWelrezo("428", "link1 | link2", MSFgTrialBal.TextMatrix(ShiftRow, 4) & "|" & MSFgTrialBal.TextMatrix(link, 4))
						SetBackFocus(MSFgTrialBal)
						Exit Sub
					End If
				ElseIf IsProfitLossRow(MSFgTrialBal, MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11), temp) And Not (MSFgTrialBal.TextMatrix(ShiftRow, 18) = "Y") Then
					If IsTBvertical Then
						MsgBoxvb6("'" & MSFgTrialBal.TextMatrix(ShiftRow, 4) & "' cannot be pasted under 'P&L appropriation' group.", MsgBoxStyle.Information, ProductTitle)
					Else
						MsgWelrezo("429", "link | PLapprEntries", MSFgTrialBal.TextMatrix(ShiftRow, 4) & "|" & "P&L appropriation entries")
					End If
					SetBackFocus(MSFgTrialBal)
					Exit Sub
				End If

				If Not MSFgTrialBal.TextMatrix(ShiftRow, 19) = "" Then
					Dim shiftParent, RowParent As Integer
					shiftParent = GetParentRow(MSFgTrialBal, ShiftRow, 8)
					RowParent = GetParentRow(MSFgTrialBal, MSFgTrialBal.Row, 8)


					If Not (MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N") Or Not (RowParent = shiftParent) Then

						If Not (shiftParent = MSFgTrialBal.Row) Then

							confMsg = True

							If IsTBvertical Then


								confMsg = False

							Else

								confMsg = False
							End If

							If confMsg = True Then
								MsgWelrezo("395", "group | link", "ledger |" & MSFgTrialBal.TextMatrix(shiftParent, 4))
								Found = True
								SetBackFocus(MSFgTrialBal)
							End If
						End If
					End If
				End If

				' Paste proceeds only if the check above set no conflict.
				If Not Found Then
					mnuPasterow_Click()
				End If

			Case "DELETELEDGER"
				mnudeleterow_Click()
				' Clears the cut-row reference after the delete.
				ShiftRow = 0
			Case "CUTGROUP"
				mnucutrow_Click(False)
			Case "INSERT&PASTEGROUP"
				' Group paste mirrors ledger paste, but the cut row must be a group (column 18 not
				' "N").
				If Not ShiftRowValid Or (ShiftIndex = "") Or UCase(Trim(MSFgTrialBal.TextMatrix(ShiftRow, 18))) = "N" Then
					MsgWelrezo("427", "Ledger", "Group")
					SetBackFocus(MSFgTrialBal)
					Exit Sub
				End If

				Dim link, temp, childPLapprRow As Integer

				link = GetParentRow(MSFgTrialBal, ShiftRow, 8)
				temp = searchInGrid(MSFgTrialBal, MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11), 11)
				childPLapprRow = GetParentRow(MSFgTrialBal, temp, 8)

				If IsProfitLossRow(MSFgTrialBal, ShiftIndex, ShiftRow) Then
					If Not (link = childPLapprRow) And Not (link = MSFgTrialBal.Row) Then
						MsgWelrezo("428", "link1 | link2", MSFgTrialBal.TextMatrix(ShiftRow, 4) & "|" & MSFgTrialBal.TextMatrix(link, 4))
						SetBackFocus(MSFgTrialBal)
						Exit Sub
					End If
				ElseIf IsProfitLossRow(MSFgTrialBal, MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11), temp) Then
					If IsTBvertical Then
						MsgWelrezo("429", "link | PLapprEntries", MSFgTrialBal.TextMatrix(ShiftRow, 4) & "|" & "P&L appropriation")
					Else
						MsgWelrezo("429", "link | PLapprEntries", MSFgTrialBal.TextMatrix(ShiftRow, 4) & "|" & "P&L appropriation entries")
					End If
					SetBackFocus(MSFgTrialBal)
					Exit Sub
				End If
				mnuPasterow_Click()

			Case "DELETEGROUP"
				mnudeleterow_Click()
				ShiftRow = 0
			Case "CUSTOMISE"
				mnuSettings_click()
			Case "SIGNDET"
				mnuSignDet_Click()
			Case "ADJENTRY"
				mnuAdjtEntry_Click()
			Case "RENAMEGROUP"
				GridInputEvent(MSFgTrialBal, False, True)
			Case "PARENTLINK"
				' Shows the parent-link column only when it is hidden (zero width).
				If MSFgTrialBal.ColWidth(26) = 0 Then
					ViewParentLinkColumn()
				End If
			Case "CREATEDEFAULTACCOUNTS"

				msfgDefaultTbt.Visible = True
				' Sizes the overlay to half the grid's height and a third of its width, then
				' centres it. For a 600x900 px grid this gives 300x300 px at top 150, left 300.
				msfgDefaultTbt.Height = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(MSFgTrialBal.Height)) / 2)
				msfgDefaultTbt.Width = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(MSFgTrialBal.Width)) / 3)
				msfgDefaultTbt.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(MSFgTrialBal.Height) - VB6.PixelsToTwipsY(msfgDefaultTbt.Height)) / 2)
				msfgDefaultTbt.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(MSFgTrialBal.Width) - VB6.PixelsToTwipsX(msfgDefaultTbt.Width)) / 2)
				' Index -1 hides every column (and later every row). Only column 6 is then widened
				' to the overlay width minus 900 twips.
				msfgDefaultTbt.ColWidth(-1) = 0
				msfgDefaultTbt.ColWidth(6) = VB6.PixelsToTwipsX(msfgDefaultTbt.Width) - 900
				msfgDefaultTbt.RowHeight(-1) = 0
				' If finalAccountGridRowsHide returns False, the overlay is removed and message
				' 434 is shown.
				If finalAccountGridRowsHide(msfgDefaultTbt, 22, 11, MSFgTrialBal, 22, 18) = False Then
					msfgDefaultTbt.Visible = False
					MsgWelrezo("434", "", "")
					MSFgTrialBal.Focus()
					Exit Sub
				End If
				' Styles each row from row 8 to the last one.
				For j = 8 To msfgDefaultTbt.Rows - 1
					appearanceMapGrid(j, msfgDefaultTbt, 18, 11, 6)
				Next

				' Hides the picB, picL, picR and picT panels while the overlay is shown.
				picB.Visible = False
				picL.Visible = False
				picR.Visible = False
				picT.Visible = False

				msfgDefaultTbt.Col = 6
				msfgDefaultTbt.Focus()
		End Select
		Exit Sub
' Logs the error text with the method name. The error is not re-raised, so the menu action simply
' ends.
ErrHandler: 
		msglog(Err.Description & Space(10) & "mnuTbEditArray_Click_event", False, True)
	End Sub
End Class
