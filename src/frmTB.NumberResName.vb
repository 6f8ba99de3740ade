' Adds Trial Balance rows for reserve names from the mapping grid that have no matching Trial
' Balance row. NumberResName first adds a temporary flag column to MsfgMappingRes and marks the
' mapping rows that need nothing: those already named in the Trial Balance, and those whose column
' 3 sets IGNOREROWCREATION to YES. Each remaining non-"H" mapping row is then either written into
' a matching empty Trial Balance row or inserted under a parent or sibling found in the Trial
' Balance. The flag column is removed on normal exit.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

#Region "Numbering orphan Reserve Names "
	
	Private Sub NumberResName(Optional ByRef ForVersionConversion As Boolean = False)
		
		On Error GoTo ErrLine
		Dim m As Integer
		Dim I As Integer
		Dim Grp As String
		Dim GETHEADING As String
		Dim ALFA As String
		Dim MAINRESULT As String
		Dim GETRESNAME As String
		Dim ADDGROUP As Boolean
		Dim chk_group As Boolean
		Dim SubGrps As String
		Dim MAINDESC As String
		Dim LastLevelParent As Integer
		
		' A "1" in this extra column means the mapping row is already covered, so the creation
		' loop below skips it.
		MsfgMappingRes.Cols = MsfgMappingRes.Cols + 1 'adding column for flag
		Dim FlagColumn As Integer
		FlagColumn = MsfgMappingRes.Cols - 1
		' The scan stops at the first row whose column 11 fails IsNormalIndex, so only the leading
		' run of rows is checked.
		For m = 8 To MSFgTrialBal.Rows - 1
			If IsNormalIndex(Trim(MSFgTrialBal.get_TextMatrix(m, 11))) = True Then
				If Trim(MSFgTrialBal.get_TextMatrix(m, 22)) <> "" Then
					Grp = getGrpNature(MSFgTrialBal.get_TextMatrix(m, 11))
					ALFA = UCase(Trim(MSFgTrialBal.get_TextMatrix(m, 22)))
					For I = 8 To MsfgMappingRes.Rows - 1
						' Only the first mapping row with the same group nature and name, compared
						' case-insensitively, is flagged.
						If Trim(MsfgMappingRes.get_TextMatrix(I, 5)) = Grp And UCase(Trim(MsfgMappingRes.get_TextMatrix(I, 0))) = ALFA Then
							If Not ForVersionConversion Then
								delete_put_Final_ac_links(m, False, I)
							End If
							MsfgMappingRes.set_TextMatrix(I, FlagColumn, 1)
							Exit For
						End If
					Next I
				End If
			Else
				Exit For
			End If
		Next m
		
		' The horizontal-to-vertical conversion runs only when all three conditions hold.
		If ay_First_part >= 2024 Then
			If IsTBvertical = True Then 
				If ForVersionConversion Then
					PLhorizontaltovertical()
				End If
			End If
		End If
		
		For I = 8 To MsfgMappingRes.Rows - 1
			GETRESNAME = "IGNOREROWCREATION"
			If getArgColVal(GETRESNAME, MsfgMappingRes.get_TextMatrix(I, 3)) = "YES" Then
				MsfgMappingRes.set_TextMatrix(I, FlagColumn, 1)
			End If
		Next I
		
		For I = 8 To MsfgMappingRes.Rows - 1
			If MsfgMappingRes.get_TextMatrix(I, FlagColumn) <> "1" Then
				If MsfgMappingRes.get_TextMatrix(I, 8) <> "H" Then
					chk_group = False
					MAINRESULT = ""
					MAINDESC = ""
					GETHEADING = ""
					For m = 8 To MSFgTrialBal.Rows - 1
						' Only the first Trial Balance row matching on mapped COA and heading type
						' is used. If its column 19 is already filled, it is left unchanged, but
						' it still counts as found, so nothing is inserted.
						If UCase(Trim(MSFgTrialBal.get_TextMatrix(m, 4))) = UCase(Trim(MsfgMappingRes.get_TextMatrix(I, 7))) And MSFgTrialBal.get_TextMatrix(m, 18) = MsfgMappingRes.get_TextMatrix(I, 8) Then
							chk_group = True
							If MSFgTrialBal.get_TextMatrix(m, 19) = "" Then
								MSFgTrialBal.set_TextMatrix(m, 19, Trim(MsfgMappingRes.get_TextMatrix(I, 0))) 'Add Reserve Name here itself
								MSFgTrialBal.set_TextMatrix(m, 27, Trim(MsfgMappingRes.get_TextMatrix(I, 7)))
								delete_put_Final_ac_links(m, False, I)
								MSFgTrialBal.set_TextMatrix(m, 22, MSFgTrialBal.get_TextMatrix(m, 19)) 'to avoid repeated TB change in mapping result
								MSFgTrialBal.set_TextMatrix(m, 21, MSFgTrialBal.get_TextMatrix(m, 21) & "#RESERVEDNAMEFROMTALLY$NO|")
							End If
							Exit For
						End If
					Next m
					If chk_group = False Then
						' This takes the code up to its last dot as the parent code, e.g. "1.2.3"
						' gives "1.2".
						SubGrps = Mid(MsfgMappingRes.get_TextMatrix(I, 9), 1, InStrRev(MsfgMappingRes.get_TextMatrix(I, 9), ".") - 1)
						' The search walks upward, so the nearest row wins. For "1.2.3", a row
						' "1.2.1" with the same dot count is a sibling (ADDGROUP True); a row
						' "1.2" is the parent (ADDGROUP False). The parent is identified by its
						' code when it is a heading ("H") and by its name otherwise.
						For m = I - 1 To 8 Step -1
							If Len(MsfgMappingRes.get_TextMatrix(I, 9)) - Len(Replace(MsfgMappingRes.get_TextMatrix(I, 9), ".", "")) = Len(MsfgMappingRes.get_TextMatrix(m, 9)) - Len(Replace(MsfgMappingRes.get_TextMatrix(m, 9), ".", "")) Then
								ADDGROUP = True
								MAINRESULT = Trim(MsfgMappingRes.get_TextMatrix(m, 0))
								GETHEADING = MsfgMappingRes.get_TextMatrix(m, 8)
								Exit For
								
							Else
								If MsfgMappingRes.get_TextMatrix(m, 9) = SubGrps Then
									ADDGROUP = False
									If MsfgMappingRes.get_TextMatrix(m, 8) <> "H" Then
										MAINRESULT = MsfgMappingRes.get_TextMatrix(m, 0)
									ElseIf MsfgMappingRes.get_TextMatrix(m, 8) = "H" Then 
										MAINRESULT = MsfgMappingRes.get_TextMatrix(m, 9)
									End If
									GETHEADING = MsfgMappingRes.get_TextMatrix(m, 8)
									Exit For
								End If
							End If
						Next m
						LastLevelParent = -1
						' Non-heading anchors are found by their reserve name in column 19, taking
						' their heading type from the Trial Balance. Heading anchors are found
						' through column 11 and column 18.
						For m = 8 To MSFgTrialBal.Rows - 1 'seaching for parent ledger group
							If GETHEADING <> "H" Then
								If UCase(Trim(MSFgTrialBal.get_TextMatrix(m, 19))) = UCase(Trim(MAINRESULT)) Then
									GETHEADING = MSFgTrialBal.get_TextMatrix(m, 18)
									LastLevelParent = m
									Exit For
								End If
							ElseIf GETHEADING = "H" Then 
								If UCase(Trim(MSFgTrialBal.get_TextMatrix(m, 11))) = UCase(Trim(MAINRESULT)) And MSFgTrialBal.get_TextMatrix(m, 18) = GETHEADING Then
									LastLevelParent = m
									Exit For
								End If
							End If
						Next m
						' If no anchor row exists in the Trial Balance, this mapping row is
						' skipped without inserting anything.
						If LastLevelParent = -1 Then
						Else
							' The insert helpers receive only the grid and a flag, so the current
							' Row is the only position they are given.
							MSFgTrialBal.Row = LastLevelParent
							Dim RowNumber As Integer
							RowNumber = -1
							' For groups, a subgroup is inserted under a parent or non-group
							' anchor, and a group is inserted beside a group sibling. Ledgers get
							' the True flag only beside a group sibling.
							If MsfgMappingRes.get_TextMatrix(I, 8) = "Y" Then
								If ADDGROUP = False Or GETHEADING = "N" Then
									RowNumber = TOInsertSubGroupB(MSFgTrialBal, True)
								Else 
									RowNumber = TOInsertGroupB(MSFgTrialBal, True)

								End If
							ElseIf MsfgMappingRes.get_TextMatrix(I, 8) = "N" Then 
								If ADDGROUP = True And GETHEADING = "Y" Then
									RowNumber = ToInsertLedger(Me.MSFgTrialBal, True)

								Else 
									RowNumber = ToInsertLedger(Me.MSFgTrialBal, False)

								End If
							End If
							MSFgTrialBal.set_TextMatrix(RowNumber, 4, Trim(MsfgMappingRes.get_TextMatrix(I, 7))) 'COA Mapped (TB Scheme) to TB, required when user deletes the inserted Groups / Ledgers
							MSFgTrialBal.set_TextMatrix(RowNumber, 19, Trim(MsfgMappingRes.get_TextMatrix(I, 0))) 'Add Reserve Name here itself
							MSFgTrialBal.set_TextMatrix(RowNumber, 21, Trim(MsfgMappingRes.get_TextMatrix(I, 3))) 'ignore row creation info
							' Column 21 was just overwritten with the mapping's column 3 options,
							' so the marker is appended after them.
							MSFgTrialBal.set_TextMatrix(RowNumber, 21, MSFgTrialBal.get_TextMatrix(RowNumber, 21) & "#ADDEDDEFAULTACC$YES|")
							MSFgTrialBal.set_TextMatrix(RowNumber, 27, Trim(MsfgMappingRes.get_TextMatrix(I, 7)))
							MSFgTrialBal.set_TextMatrix(RowNumber, 22, Trim(MSFgTrialBal.get_TextMatrix(RowNumber, 19))) 'to avoid repeated TB change in mapping result
							MSFgTrialBal.set_TextMatrix(RowNumber, 20, Trim(MsfgMappingRes.get_TextMatrix(I, 5)))
						End If
						
					End If
				End If
			End If
		Next I
		' This drops the temporary flag column added at the start, restoring the grid's original
		' column count.
		MsfgMappingRes.Cols = MsfgMappingRes.Cols - 1
		Exit Sub
ErrLine: 
		msglog(Err.Description & Space(10) & "NumberResName", False, True)
	End Sub
#End Region

End Class
