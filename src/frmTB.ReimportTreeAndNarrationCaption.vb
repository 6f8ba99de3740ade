' Brings the form's trial balance grid MSFgTrialBal in line with the rows of
' MDIItax.GrdTrBalMain(0). Rows missing from it are inserted under their matching parent, renamed
' rows get their new name, and rows whose ±-separated stored path names a different parent are
' moved under the parent matched by full path. buildTreeActual builds such paths by walking
' dot-separated column 11 indexes up through GetParentRow, and getParentFromTallyTree picks one
' segment out of a path. searchInGrid finds rows by a column value, a group flag and an optional
' ALTNAME parent. The rest of the class handles the back button, its tooltip, menu item states and
' the narration options.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports stdole
Imports Microsoft.VisualBasic.compatibility
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs two passes over the source grid. The first inserts rows absent from MSFgTrialBal and
    ''' renames rows whose column 25 differs from column 4. The second moves rows whose stored path
    ''' places them under another parent. The moves run after all inserts, so destMatch can find a
    ''' parent that the first pass added.
    ''' </summary>
    Private Sub createRenameReorderReimportedRows()
        On Error GoTo ErrHandler
        ' Rows above 8 are skipped in both grids, and a found row must be at least FIRST_ROW to
        ' count as a match.
        Const FIRST_ROW As Integer = 8
        Dim groupUnderRe, actualTreeMG, existPartInCurrentTree As String
        Dim tempLedgerDestRow As String, groupDestInd, grpDestRow, ledgerDestRow As Integer
        Dim particular, groupCube As String, tempIndex As Integer
        Dim filled As Boolean, tempLedgerFilled As Boolean, ledgerParent As Integer
        Dim x, y, i, j As Integer, sourceMatch, destGroupFlag As String
        For x = FIRST_ROW To MDIItax.GrdTrBalMain(0).Rows - 1
            ModTB.IncrmtProgressBar(pb1, 1, Nothing)
            ' In both passes, only rows whose column 11 passes IsNormalIndex are handled.
            If ModTB.IsNormalIndex(MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 11)) Then
                ' An empty column 24 means the row has no stored path. Rows whose column 21 args
                ' carry BLNKGRPLDGR=YES are skipped here and in the rename branch.
                If MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 24) = "" And getArgColVal("BLNKGRPLDGR", MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 21)) <> "YES" Then
                    'searchinGrid of current  group 
                    j = searchInGrid(MSFgTrialBal, MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 4), 4, MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 18), False, -1, , MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 21))
                    ' searchInGrid returns -1 when nothing matches, so j <= 0 means no row with
                    ' this name, group flag and ALTNAME parent exists in MSFgTrialBal yet.
                    If j <= 0 Then
                        grpDestRow = GetParentRow(MDIItax.GrdTrBalMain(0), x, 8)
                        If grpDestRow >= FIRST_ROW Then
                            'get destination details
                            groupUnderRe = MDIItax.GrdTrBalMain(0).get_TextMatrix(grpDestRow, 24)
                            groupCube = MDIItax.GrdTrBalMain(0).get_TextMatrix(grpDestRow, 4)
                            existPartInCurrentTree = MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 4)
                            destGroupFlag = MDIItax.GrdTrBalMain(0).get_TextMatrix(grpDestRow, 18)
                            ' A parent without a stored path is found by its column 4 name,
                            ' narrowed by the ALTNAME in its column 21. A parent with a stored
                            ' path is found by that column 24 path, with no ALTNAME filter.
                            If groupUnderRe = "" Then
                                sourceMatch = MDIItax.GrdTrBalMain(0).get_TextMatrix(grpDestRow, 4)
                                tempIndex = 4
                                tempLedgerDestRow = MDIItax.GrdTrBalMain(0).get_TextMatrix(grpDestRow, 21)
                            Else
                                sourceMatch = MDIItax.GrdTrBalMain(0).get_TextMatrix(grpDestRow, 24)
                                tempIndex = 24
                                tempLedgerDestRow = ""
                            End If
                            ledgerDestRow = searchInGrid(MSFgTrialBal, sourceMatch, tempIndex, destGroupFlag, False, -1, , tempLedgerDestRow)
                            If ledgerDestRow >= FIRST_ROW Then
                                ' Selecting the found parent makes the insert calls below add the
                                ' new row under it.
                                MSFgTrialBal.Row = ledgerDestRow
                                'to insert  in destination rows parent
                                filled = True
                                ' Only one of the two P&L appropriation rows is inserted. "P&L
                                ' appropriation entries" is inserted only in a vertical TB and
                                ' "P&L appropriation" only in a horizontal one. Example: with
                                ' IsTBvertical False and "P&L appropriation entries", filled
                                ' becomes False and nothing is inserted.
                                If UCase(MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 4)) = UCase("P&L appropriation entries") Then
                                    If Not ModTB.IsTBvertical Then filled = False
                                ElseIf UCase(MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 4)) = UCase("P&L appropriation") Then
                                    If ModTB.IsTBvertical Then filled = False
                                End If
                                If filled Then
                                    ' A column 18 flag of "Y" inserts a subgroup and "N" inserts a
                                    ' ledger; any other flag inserts nothing.
                                    If UCase(MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 18)) = "Y" Then
                                        groupDestInd = TOInsertSubGroupB(MSFgTrialBal, True)
                                    ElseIf UCase(MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 18)) = "N" Then
                                        ToInsertLedger(MSFgTrialBal, (False))
                                        tempLedgerFilled = True
                                    End If
                                End If
                                ' A new ledger is taken to be at ledgerDestRow + 1, directly below
                                ' the parent, while a new subgroup's row is the value
                                ' TOInsertSubGroupB returned. Either way the name is copied, the
                                ' BLNKGRPLDGR marker is stripped from column 21, and FillStockArg
                                ' refreshes just that row.
                                If tempLedgerFilled Then
                                    MSFgTrialBal.set_TextMatrix(ledgerDestRow + 1, 4, existPartInCurrentTree)
                                    MSFgTrialBal.set_TextMatrix(ledgerDestRow + 1, 21, Replace(MSFgTrialBal.get_TextMatrix(ledgerDestRow + 1, 21), "#BLNKGRPLDGR$YES|", ""))
                                    FillStockArg(MSFgTrialBal, ledgerDestRow + 1, ledgerDestRow + 1, False)
                                    ' tempLedgerFilled and groupDestInd both keep their values
                                    ' across loop iterations, so each is reset after use.
                                    tempLedgerFilled = False
                                Else
                                    If groupDestInd > FIRST_ROW Then
                                        MSFgTrialBal.set_TextMatrix(groupDestInd, 4, existPartInCurrentTree)
                                        MSFgTrialBal.set_TextMatrix(groupDestInd, 21, Replace(MSFgTrialBal.get_TextMatrix(groupDestInd, 21), "#BLNKGRPLDGR$YES|", ""))
                                        FillStockArg(MSFgTrialBal, groupDestInd, groupDestInd, False)
                                        groupDestInd = 0
                                    End If
                                End If
                            End If
                        End If
                    End If
                ElseIf MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 25) <> MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 4) And getArgColVal("BLNKGRPLDGR", MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 21)) <> "YES" Then
                    For y = FIRST_ROW To MSFgTrialBal.Rows - 1
                        If ModTB.IsNormalIndex(MSFgTrialBal.get_TextMatrix(y, 11)) Then
                            If MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 25) = MSFgTrialBal.get_TextMatrix(y, 25) Then
                                If UCase(MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 24)) = UCase(MSFgTrialBal.get_TextMatrix(y, 24)) Then
                                    ' With an ALTNAME the new name is written at once. Without
                                    ' one, it is written only when no row with that name and group
                                    ' flag exists yet. The scan stops at the first counterpart for
                                    ' which such a row is found.
                                    If Trim(getArgColVal("ALTNAME", UCase(MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 21)))) <> "" Then
                                        MSFgTrialBal.set_TextMatrix(y, 4, MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 4))
                                        Exit For
                                    Else
                                        j = searchInGrid(MSFgTrialBal, MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 4), 4, MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 18))
                                        If j <= 0 Then
                                            MSFgTrialBal.set_TextMatrix(y, 4, MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 4))
                                        Else
                                            'rename reimported row
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next y
                End If
            End If
        Next x
        ' Only rows whose column 24 path has more than one segment (contains ±) are checked for
        ' moving.
        For x = FIRST_ROW To MDIItax.GrdTrBalMain(0).Rows - 1
            If ModTB.IsNormalIndex(MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 11)) Then
                If MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 24) <> "" And InStr(1, MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 24), "±") > 0 Then
                    ledgerParent = GetParentRow(MDIItax.GrdTrBalMain(0), x, 8)
                    If ledgerParent >= FIRST_ROW Then
                        ' this is parent grp of current ledger
                        particular = MDIItax.GrdTrBalMain(0).get_TextMatrix(ledgerParent, 4)
                        groupCube = MDIItax.GrdTrBalMain(0).get_TextMatrix(ledgerParent, 24)
                        actualTreeMG = MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 24)
                        existPartInCurrentTree = MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 18)
                        ' Level 1 is the second-last segment of the row's own path, and level 0 is
                        ' the last segment of its current parent's path. Example: row path
                        ' "Assets±Cash±Petty" against parent path "Assets±Bank" compares "Cash"
                        ' with "Bank", so the row is moved.
                        If getParentFromTallyTree(actualTreeMG, 1) <> getParentFromTallyTree(groupCube, 0) Then
                            'search below source as string in 24 in msfgTrialBal
                            j = searchInGrid(MSFgTrialBal, actualTreeMG, 24, existPartInCurrentTree)
                            If j >= FIRST_ROW Then
                                'destmatch - alternate name, simple name
                                'get destination details                
                                grpDestRow = destMatch(buildTreeActual(MDIItax.GrdTrBalMain(0), x), MDIItax.GrdTrBalMain(0).get_TextMatrix(x, 4))
                                If grpDestRow >= FIRST_ROW Then
                                    ' ShiftRow and ShiftIndex record the source row and its column
                                    ' 11 index, and Row selects the destination before PasteRowTB
                                    ' runs. The second PasteRowTB argument is True only for a
                                    ' ledger (flag "N").
                                    ShiftRow = j
                                    ShiftIndex = MSFgTrialBal.get_TextMatrix(ShiftRow, 11)
                                    MSFgTrialBal.Row = grpDestRow
                                    If MSFgTrialBal.get_TextMatrix(j, 18) = "N" Then
                                        PasteRowTB(True, True, False, 0, True, Nothing)
                                    Else
                                        PasteRowTB(True, False, False, 0, True, Nothing)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next x
        Exit Sub
' Any runtime error ends both passes and is only logged, so rows after the failing one are left
' unprocessed.
ErrHandler:
        Call msglog(Err.Description & Space(10) & "createRenameReorderReimportedRows", False, True)
    End Sub
    ''' <summary>
    ''' Builds a ±-joined path of column 4 names from the top-level ancestor down to row. An index
    ''' containing "." is a child, so its parent is found with GetParentRow and the call recurses;
    ''' an index without "." ends the recursion. Example: "Assets" at index 2 and "Cash" at 2.1 give
    ''' "Assets±Cash".
    ''' </summary>
    Public Function buildTreeActual(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef row As Integer) As String
        On Error GoTo ErrHandler
        Dim i As Integer
        i = row
        If InStr(1, msfg.get_TextMatrix(i, 11), ".") > 0 Then
            i = GetParentRow(msfg, i, 8)
            buildTreeActual = buildTreeActual(msfg, i) & "±" & msfg.get_TextMatrix(row, 4)
        Else
            buildTreeActual = msfg.get_TextMatrix(i, 4)
        End If
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "buildTreeActual", False, True)
    End Function
    ''' <summary>
    ''' Returns the first row from 8 on whose built path, plus "±" and currentParticular, equals
    ''' actualTreeMG. Example: "Assets±Cash" with "Cash" returns the row whose path is "Assets". It
    ''' returns 0 when nothing matches or an error is logged.
    ''' </summary>
    Private Function destMatch(ByVal actualTreeMG As String, ByRef currentParticular As String) As Integer
        On Error GoTo ErrHandler
        'build  tree for each index   and  match    particular as tree and that index as other argument  
        Dim rowsfx As String
        Dim i As Integer
        For i = 8 To MSFgTrialBal.Rows - 1
            If ModTB.IsNormalIndex(MSFgTrialBal.get_TextMatrix(i, 11)) Then
                rowsfx = buildTreeActual(MSFgTrialBal, i)
                If (rowsfx & "±" & currentParticular) = actualTreeMG Then
                    destMatch = i
                    Exit Function
                End If
            End If
        Next i
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "destMatch", False, True)
    End Function
    Private Function searchInGrid(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal searchFor As String, ByVal col As Integer, Optional ByVal Group As String = "", Optional ByRef reverseSearch As Boolean = False, Optional ByRef searchFrom_row As Integer = -1, Optional ByRef exceptThisRow As Integer = -1, Optional ByRef rowarg As String = "") As Integer
        On Error GoTo ErrHandler
        Const BIG_INDEX As Integer = -1
        ' Returns the first matching row, or -1 when none matches. A forward search starts at
        ' searchFrom_row or row 8. A reverse search runs from searchFrom_row down to 8, so with
        ' the default of -1 it checks no rows.
        searchInGrid = BIG_INDEX
        Dim idx, i, j, startRow, sNarrow As Integer
        Dim grpParent As String
        If reverseSearch Then
            startRow = searchFrom_row
            j = 8
            sNarrow = -1
        Else
            If searchFrom_row > -1 Then
                startRow = searchFrom_row
            Else
                startRow = 8
            End If
            j = msfg.Rows - 1
            sNarrow = 1
        End If
        grpParent = ""
        For idx = startRow To j Step sNarrow
            If ModTB.IsNormalIndex(msfg.get_TextMatrix(idx, 11)) Then
                ' The column value is compared trimmed and case-insensitively. Group is compared
                ' exactly with column 18, and exceptThisRow is never returned.
                If UCase(VB.Trim(msfg.get_TextMatrix(idx, col))) = UCase(VB.Trim(searchFor)) And (Group = "" Or msfg.get_TextMatrix(idx, 18) = Group) And exceptThisRow <> idx Then
                    ' The ALTNAME's text after the last "(" is taken, with its final character
                    ' dropped. Example: "Cash (Current Assets)" gives "Current Assets". The row
                    ' whose column 19 equals that becomes the parent, and its index plus "." is
                    ' the prefix a candidate's index must start with. Without a "(", the whole
                    ' value minus its last character is used.
                    If rowarg <> "" Then
                        rowarg = VB.Trim(getArgColVal("ALTNAME", rowarg))
                        If rowarg <> "" Then
                            rowarg = VB.Mid(rowarg, InStrRev(rowarg, "(") + 1)
                            rowarg = VB.Mid(rowarg, 1, Len(rowarg) - 1)
                            For i = 8 To msfg.Rows - 1
                                If UCase(VB.Trim(msfg.get_TextMatrix(i, 19))) = UCase(VB.Trim(rowarg)) Then
                                    grpParent = VB.Trim(msfg.get_TextMatrix(i, 11)) & "."
                                    Exit For
                                End If
                            Next i
                        End If
                        ' If grpParent is still empty, this candidate is not accepted and the scan
                        ' goes on.
                        If InStr(1, msfg.get_TextMatrix(idx, 11), grpParent) = 1 And grpParent <> "" Then
                            searchInGrid = idx
                            Exit For
                        End If
                    Else
                        searchInGrid = idx
                        Exit For
                    End If
                End If
            End If
        Next idx
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "searchInGrid", False, True)
    End Function
    ''' <summary>
    ''' Returns the path segment Level places from the end, where 0 is the last segment. Example:
    ''' "A±B±C" gives "C" at level 0 and "B" at level 1.
    ''' </summary>
    Public Function getParentFromTallyTree(ByVal tree As String, ByRef Level As Integer) As String
        Dim i As Integer
        getParentFromTallyTree = ""
        On Error GoTo ErrHandler
        ' The leading ± lets InStrRev find the first segment too. Once every segment is consumed,
        ' tempTree is "", so asking for a deeper level returns "". Example: "A" at level 1 gives
        ' "".
        Dim tempTree As String = "±" & tree
        For i = 0 To Level
            If tempTree = "" Then
                Return ""
            Else
                getParentFromTallyTree = VB.Mid(tempTree, InStrRev(tempTree, "±") + Len("±"))
                tempTree = VB.Mid(tempTree, 1, InStrRev(tempTree, "±") - 1)
            End If
        Next
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "getParentFromTallyTree", False, True)
    End Function
	
	Private Sub PicBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicBack.Click
		On Error GoTo ErrHandler
		
        ' While the adjustment-entry frame is open, the back button only closes that frame.
        If fraAdjEntry.Visible = True Then
            cmdadjclose_Click()
            Exit Sub
        End If

        ' Sheet 0 closes the form, sheets 1 and 2 go through the BS/PL exit menu handler, and any
        ' other value does nothing.
        If IdentifySheet = 0 Then
            ' Calls the Leave handler first, so a pending edit in txtinput is committed before the
            ' form closes.
            If LostFocusFlag = True Then
                txtinput_Leave(txtinput, New System.EventArgs())
            End If

            ' AvoidfrmActivated is 1 only while Select runs and is reset before Close.
            AvoidfrmActivated = 1
            If Me.IsHandleCreated = False Then
                Me.Select()
            End If
            AvoidfrmActivated = 0


            Me.Close()
        ElseIf IdentifySheet = 1 Or IdentifySheet = 2 Then
            Call mnuExitBsPl_Click()
        End If

		Exit Sub
		
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "PicBack_Click", False, True)
	End Sub
	
	''' <summary>
	''' Moving over the back button hides the tooltips. frmTBMap's label is touched only when
	''' IsfrmTBMapLoad is 1.
	''' </summary>
	Private Sub PicBack_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicBack.MouseMove
		Try
			lblgtooltip.Visible = False
            If IsfrmTBMapLoad = 1 Then frmTBMap.lbltooltip.Visible = False
        Catch ex As Exception
			Call msglog(VB.Err.Description & Space(10) & Me.Name & "_PicBack_MouseMove", False, True)
		End Try
	End Sub
	
	Private Sub MakeNAMnuInvisible()
		On Error GoTo ErrHandler
		' A CREATEBILLS item disabled on frmmain is also disabled here. This code never re-enables
		' it, and it hides the item when BigFirmLic > 0.
		If frmmain.mnumiscsub(menu_index((frmmain.mnumiscsub), "CREATEBILLS")).Enabled = False Then
			mnumiscsub(menu_index(mnumiscsub, "CREATEBILLS")).Enabled = False
		End If
		If BigFirmLic > 0 Then
            mnumiscsub(menu_index((mnumiscsub), "CREATEBILLS")).Visible = False
		End If
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "MakeNAMnuInvisible", False, True)
	End Sub
	
	Private Sub Optnarration_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Optnarration.CheckedChanged
        ' CheckedChanged fires on both check and uncheck, so only the newly checked option acts,
        ' and nothing happens during initialization.
        If eventSender.Checked Then

            Dim Index As Integer = Optnarration.GetIndex(eventSender)
            On Error GoTo ErrHandler
            If IsInitializing Then Exit Sub
            ' Option 0 puts the narration alongside the description. After message 416 is shown,
            ' its line breaks are replaced by spaces.
            If Index = 0 Then
                If InStr(1, Txtnarration.Text, vbCrLf) > 0 Then
                    Call MsgWelrezo("416", "", "", "")
                    Txtnarration.Text = Replace(Txtnarration.Text, vbCrLf, " ")
                End If
            End If
            Exit Sub
ErrHandler:
            Call msglog(Err.Description & Space(10) & "Optnarration_Click", False, True)
        End If
	End Sub
    ''' <summary>
    ''' Fills arr with the trimmed non-blank lines of NarrString, prefixing every line after the
    ''' first with a space and wrapping the whole in parentheses. Example: "Paid rent" + CRLF + CRLF
    ''' + " for May " gives "(Paid rent" and " for May)". When there is no non-blank line, arr is
    ''' left unchanged. For the along-with-description option, NarrString itself is rewritten onto
    ''' one line.
    ''' </summary>
    Private Sub GetNarrationStringArr(ByRef NarrString As String, ByRef arr() As String, ByVal NarrOption As String)

        On Error GoTo ErrHandler
        If NarrOption = NarrationOptionAlongWithDesc Then NarrString = Trim(Replace(NarrString, vbCrLf, " "))
            Dim index, cnt, nolines As Integer
        Dim newarr() As String
        newarr = Split(NarrString, vbCrLf)
        If NarrString = "" Then 'ubound gives 0 when the string is empty
            nolines = -1
        Else
            nolines = UBound(newarr)
        End If
        index = 0
        For cnt = 0 To nolines
            If Trim(newarr(cnt)) <> "" Then
                ReDim Preserve arr(index)
                If index > 0 Then
                    newarr(cnt) = Space(1) & Trim(newarr(cnt))
                Else
                    newarr(cnt) = Trim(newarr(cnt))
                End If
                arr(index) = newarr(cnt)
                index = index + 1
            End If
        Next cnt
        If index > 0 Then
            arr(0) = "(" & arr(0)
            arr(UBound(arr)) = arr(UBound(arr)) & ")"
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "GetNarrationStringArr", False, True)
    End Sub

    Private Sub SetNarrationCaption(ByRef NarrType As String)
        On Error GoTo ErrHandler
        ' For LEDGER the third option is hidden; for GROUP it is captioned and shown. Any other
        ' type leaves the options unchanged. The "&" marks each option's access key.
        If UCase(NarrType) = "LEDGER" Then
            Optnarration(0).Text = "With the Account &description"
            Optnarration(1).Text = "&Below the Account description"
            Optnarration(2).Visible = False
        ElseIf UCase(NarrType) = "GROUP" Then
            Optnarration(0).Text = "With the Group &description"
            Optnarration(1).Text = "&Below the Group description"
            Optnarration(2).Text = "&End of the Group"
            Optnarration(2).Visible = True
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "SetNarrationCaption", False, True)
    End Sub
End Class
