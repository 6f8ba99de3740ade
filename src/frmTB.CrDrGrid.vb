' Lets one trial balance row in MSFgTrialBal be mapped separately on its debit and credit sides to
' rows of frmTBMap.MSFgTree, using a small overlay grid, MsfgCrDr. Row 0 of that grid is the Dr
' side and row 1 is the Cr side; column 1 holds the mapped description and column 2 holds the
' linked index. placeCrDrgrid shows the overlay under the current cell, and RestoreCrDrgrid fills
' it from " | "-separated strings. Leaving the overlay commits each non-blank side through
' UpdateTBGrd and setMapValue_thisIndx, and Delete clears one side. check_grp_led separately
' decides whether a trial balance row behaves as a group or a ledger by matching the sub-grid rows
' in msfgmainsdf against the rows below it.
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
#Region "Varialble Declaration"
#End Region

    ''' <summary>
    ''' Returns "grp" or "led" for trial balance row j, judged by its group name in column 6, and
    ''' also writes a repeat flag into column 18. On an error it logs the message and returns an
    ''' empty value.
    ''' </summary>
    Private Function check_grp_led(ByVal j As Integer, ByVal reservedname_col As Integer, ByVal namecol As Integer, ByVal repeat_col As Integer, ByRef str_arg As String, ByVal curyear As Boolean) As String
		On Error GoTo err_handler
		Dim startRow, lastrow As Integer
		Dim idxled As Integer
		Dim retatr_led As String
		Dim flag As Integer
		Dim checked, l As Integer
		Dim m As String
		Dim grp_repeatwithin_ldg As String
		Dim nodexml_nm, strcri, nodexml_nm_reserved As String
		Dim checkcol As Integer
		Dim tempcur_flag As Integer
		
		grp_repeatwithin_ldg = ""
		nodexml_nm = ""
		nodexml_nm_reserved = ""
		m = MSFgTrialBal.TextMatrix(j, 6) 'mapping this only when group is this
		strcri = "#GrpName$" & m & "|"
		flag = 0
		' The str_arg value picks the node name to look for. For STOCK, the column is still looked
		' up under GRPSUMMARY. Any other value leaves both node names empty.
		If str_arg = "" Then
			nodexml_nm = "GRPSUMMARY"
			nodexml_nm_reserved = nodexml_nm
		ElseIf str_arg = "STOCK" Then 'STOCK
			nodexml_nm = "GRPSUMMARYSTOCK"
			nodexml_nm_reserved = "GRPSUMMARY"
		ElseIf str_arg = "INVENTORY" Then
			nodexml_nm = "GRPSUMMARYINVENTORY"
			nodexml_nm_reserved = nodexml_nm
		End If
		checkcol = find_xmlColNum(nodexml_nm_reserved)
		'checking the group from node
		For checked = 0 To msfgmainsdf.Rows - 1
			If nodexml_nm = msfgmainsdf.TextMatrix(checked, 0) And UCase(Trim(MSFgTrialBal.TextMatrix(j, 6))) = UCase(Trim(msfgmainsdf.TextMatrix(checked, checkcol))) Then
				flag = 1
				Exit For
			End If
		Next 
		
        If flag = 0 Then
            ''Changes For Inventory
            If str_arg = "INVENTORY" Then
                If curyear = False Then
                    tempcur_flag = 1
                End If
                ' The year comes from the first four characters of frmmain.txtname(2). For text
                ' starting "2024", the range is 20230401 to 20240331 when curyear is True, and
                ' 20220401 to 20230331 when it is False. tempcur_flag starts at 0 on every call.
                strcri = strcri & "#FRMDT$" & CStr(Val(Mid(frmmain.txtname(2).Text, 1, 4)) - 1 - tempcur_flag) & "0401|#TODT$" & CStr(Val(Mid(frmmain.txtname(2).Text, 1, 4)) - tempcur_flag) & "0331|"
            ElseIf str_arg = "STOCK" Then 'STOCK
                If curyear = False Then
                    tempcur_flag = 1
                End If
                ' STOCK uses one date for both ends. For "2024", both FRMDT and TODT are 20240401,
                ' or both are 20230401 when curyear is False.
                strcri = strcri & "#FRMDT$" & CStr(Val(Mid(frmmain.txtname(2).Text, 1, 4)) - tempcur_flag) & "0401|#TODT$" & CStr(Val(Mid(frmmain.txtname(2).Text, 1, 4)) - tempcur_flag) & "0401|#STKTYPE$" & nodexml_nm & "|"
            End If
            Call xmlread(nodexml_nm_reserved, reservedname_col, namecol, strcri)
        End If

        ' startRow and lastrow come back ByRef and mark this group's block in msfgmainsdf. Blank
        ' items are then removed from that block, with True passed only for INVENTORY.
        Call findstartend_subgrid(MSFgTrialBal.TextMatrix(j, 6), startRow, lastrow, nodexml_nm, checkcol)
        If str_arg = "" Or str_arg = "STOCK" Then
            Call RemoveBlankItems(startRow, lastrow, False)
        ElseIf str_arg = "INVENTORY" Then
            Call RemoveBlankItems(startRow, lastrow, True)
        End If
        
        'find the legder or group
        flag = 0
        ' A block with only its header row has no children, so the row counts as a ledger and the
        ' repeat flag stays empty.
        If startRow = lastrow Then '   for ledger
            retatr_led = "led"
        Else
            l = 0
            idxled = getcolnum("<DSPDISPNAME>", msfgmainsdf, startRow, "True", False)
            ' Corrects special characters over the same two row ranges before they are compared,
            ' so that the text compared below matches.
            Call SplChar_Correction_TB(msfgmainsdf, startRow + 1, lastrow, idxled, MSFgTrialBal, j + 1, j + lastrow - startRow, 6)

            ' Compares each child row in turn with the trial balance rows directly under j. For a
            ' block from 10 to 13, rows 11, 12 and 13 are checked against j+1, j+2 and j+3. A
            ' single mismatch makes the row a ledger with repeat flag "Y".
            For checked = startRow + 1 To lastrow
                l = l + 1
                If UCase(Trim(msfgmainsdf.TextMatrix(checked, idxled))) <> UCase(Trim(MSFgTrialBal.TextMatrix(j + l, 6))) Then
                    flag = 1
                    Exit For
                End If
            Next 
            If flag = 0 Then
                retatr_led = "grp"
                grp_repeatwithin_ldg = "N"
            Else
                retatr_led = "led"
                grp_repeatwithin_ldg = "Y" 'means repeation is there
                flag = 0
            End If
        End If
        
        ' Only the first later row with the same group name gets the flag. The last grid row has
        ' no rows below it, so it is skipped.
        If j <> MSFgTrialBal.Rows - 1 Then
            For checked = j + 1 To MSFgTrialBal.Rows - 1
                If UCase(Trim(MSFgTrialBal.TextMatrix(j, 6))) = UCase(Trim(MSFgTrialBal.TextMatrix(checked, 6))) Then
                    MSFgTrialBal.TextMatrix(checked, 18) = grp_repeatwithin_ldg
                    Exit For
                End If
            Next 
        End If
        
        check_grp_led = retatr_led
        Exit Function
err_handler: 
        MsgLog(Err.Description & Space(10) & "check_grp_led", False, True)
        
    End Function
	
#Region "Sub MsfgCrDr DblClick"
	Private Sub MsfgCrDr_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgCrDr.DblClick
		On Error GoTo ErrHandler
		' Works out the nature override for the side that was clicked before frmTBMap is shown, so
		' that the map form can read ChangedgrpNature.
		Call changeGroupNature(MSFgTrialBal.Row)
		frmTBMap.Visible = True 'which ever form is selected thro grid on top view then it should be focused,earlier the form frmTB gets focus even though groups frm is selected.


        frmTBMap.Activate()
        Exit Sub
ErrHandler:
        Dim msg As String
        Dim val As Boolean = False
        msg = Err.Description & Space(10) & "MsfgCrDr_DblClick"
        Call MsgLog(msg, val, True)
    End Sub
#End Region
    Private Sub changeGroupNature(ByRef RowNo As Integer)
        On Error GoTo ErrHandler
        Dim grpnature As String
        grpnature = UCase(Trim(MSFgTrialBal.TextMatrix(RowNo, 20)))
        ChangedgrpNature = ""
        If MsfgCrDr.Row = 0 Then
            If grpnature = "L" Then
                ChangedgrpNature = "A" 'The Dr brought in from 'liabilities' to 'Assets'
            ElseIf grpnature = "I" Then
                ChangedgrpNature = "E" 'The Dr brought in from 'Income' to 'Expenses'
            End If
        ElseIf MsfgCrDr.Row = 1 Then
            If grpnature = "A" Then
                ChangedgrpNature = "L" 'The Cr brought in from 'Assets' to 'Liabilities'
            ElseIf grpnature = "E" Then
                ChangedgrpNature = "I" 'The Cr brought in from 'Expenses' to 'Income'
            End If
        End If
        Exit Sub
ErrHandler:
        Dim msg As String
        Dim val As Boolean = False
        msg = Err.Description & Space(10) & "changeGroupNature"
        Call MsgLog(msg, val, True)
	End Sub
#Region "Sub msfgmainsdf KeyDown Event"
	Private Sub MsfgCrDr_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles MsfgCrDr.KeyDownEvent
        On Error GoTo ErrHandler
        If lblgtooltip.Visible = True Then lblgtooltip.Visible = False
        ' After the form-level handler runs, a key code of 0 stops any further handling. Enter
        ' then acts like a double-click before the Delete check runs.
        Call FormKeyDownEvent(eventArgs.KeyCode, eventArgs.Shift)
        If eventArgs.KeyCode = 0 Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Enter Then
            MsfgCrDr_DblClick(MsfgCrDr, New System.EventArgs())
        End If
        Call msfgCrDr_keydown_Event(eventArgs.KeyCode)
        Exit Sub
ErrHandler:
        Dim msg As String
        Dim val As Boolean = False
        msg = Err.Description & Space(10) & "MsfgCrDr_KeyDown"
        Call MsgLog(msg, val, True)
		
	End Sub
#End Region
	
#Region "KeyUp Event"
    ''' <summary>
    ''' Only forwards the key to the form-level key-up handler.
    ''' </summary>
    Private Sub MsfgCrDr_KeyUpEvent(ByVal sender As Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles MsfgCrDr.KeyUpEvent
        On Error GoTo ErrHandler
        Call FormKeyUpEvent(e.KeyCode, e.Shift)
        If e.KeyCode = 0 Then Exit Sub
        Exit Sub
ErrHandler:
        Dim msg As String
        Dim val As Boolean = False
        msg = Err.Description & Space(10) & "MSFgCrDr_KeyUpEvent"
        Call MsgLog(msg, val, True)
    End Sub
#End Region
    Private Sub MsfgCrDr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgCrDr.Leave
        On Error GoTo ErrHandler
        'ChangedIn : 1.5.2
        'RRemarks : CrDr Mapping in TB
        Call MsfgCrDr_LostFocusEvent(CrDrSelRow)
        MsfgCrDr.Visible = False
        Exit Sub
ErrHandler:
        Dim msg As String
        Dim val As Boolean = False
        msg = Err.Description & Space(10) & "MsfgCrDr_LostFocus"
        Call MsgLog(msg, val, True)
    End Sub
#Region "Function MsfgCrDr_LostFocus"
    ''' <summary>
    ''' For each non-blank side, finds the linked tree row from the stored index and description,
    ''' then updates the trial balance row, passing side 0 for Dr and 1 for Cr. The tree row's map
    ''' value is then set.
    ''' </summary>
    Private Sub MsfgCrDr_LostFocusEvent(ByRef CrDrRow As Integer)
        On Error GoTo ErrHandler
        'CHANGED IN : 1.5.2
        'REMARKS : FOR CR/DR MAPPING IN TB
        'ChangedIn 1.5.2-->
        Dim treergrdrownFgcrdr, treergrdrownFgCr As Integer
        Dim tGrdBalMaptext As String
        Dim sgprev As Integer

        ' The value read from tree row 1, column 6 is passed to every GetLinkedRow lookup below.
        ' CShort raises an error if that cell is not numeric.
        sgprev = CShort(frmTBMap.MSFgTree.TextMatrix(1, 6))

        'CRDR TEXT HERE
        ' finding the respective row in treegrid for each of the DR, CR items
        If Trim(MsfgCrDr.TextMatrix(0, 1)) <> "" Then
            treergrdrownFgcrdr = GetLinkedRow(frmTBMap.MSFgTree, MsfgCrDr.TextMatrix(0, 2), sgprev, MsfgCrDr.TextMatrix(0, 1), frmTBMap.MSFgTree.TextMatrix(1, 7), frmTBMap.MSFgTree.TextMatrix(1, 13))

            ' Column 15 is read before UpdateTBGrd runs, so setMapValue_thisIndx receives the
            ' mapping text from before this update.
            tGrdBalMaptext = MSFgTrialBal.TextMatrix(CrDrRow, 15)
            Call UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, CrDrRow, MsfgCrDr.TextMatrix(0, 1), treergrdrownFgcrdr, False, False, 0, False, True)
            Call setMapValue_thisIndx(frmTBMap.MSFgTree, MSFgTrialBal, treergrdrownFgcrdr, tGrdBalMaptext, "")
        End If

        ' finding the respective row in treegrid for each of the DR, CR items
        If Trim(MsfgCrDr.TextMatrix(1, 1)) <> "" Then
            treergrdrownFgCr = GetLinkedRow(frmTBMap.MSFgTree, MsfgCrDr.TextMatrix(1, 2), sgprev, MsfgCrDr.TextMatrix(1, 1), frmTBMap.MSFgTree.TextMatrix(1, 7), frmTBMap.MSFgTree.TextMatrix(1, 13))

            tGrdBalMaptext = MSFgTrialBal.TextMatrix(CrDrRow, 15)
            Call UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, CrDrRow, MsfgCrDr.TextMatrix(1, 1), treergrdrownFgCr, False, False, 1, False, True)
            Call setMapValue_thisIndx(frmTBMap.MSFgTree, MSFgTrialBal, treergrdrownFgCr, tGrdBalMaptext, "")
        End If
        'ChangedIn 1.5.2<--
        Exit Sub
ErrHandler:
        Dim msg As String
        Dim val As Boolean = False
        msg = Err.Description & Space(10) & "MsfgCrDr_LostFocusEvent"
        Call MsgLog(msg, val, True)
	End Sub
#End Region
	'''''''''''''CHANGED IN VERSION : 1.5.2 (end)
#Region "Setting the contents of the MsfgCrDr from MSFgTrialBal"
    ''' <summary>
    ''' MappedItems and MappedIndexes are split in the same way. For example, "Cash | Bank" puts
    ''' Cash on Dr and Bank on Cr, so both strings are expected to carry the separator together.
    ''' </summary>
    Public Sub RestoreCrDrgrid(ByRef MappedItems As String, ByRef MappedIndexes As String)
        On Error GoTo ErrHandler
        'Changed in : 1.5.2
        'REMARKS : CR/DR mapping in TB
        'Changedin 1.5.2-->
        Call loadCrDrGrid()
        'Changed In : 1.5.2
        If Trim(MappedItems) = "" Then
            MsfgCrDr.TextMatrix(0, 1) = ""
            MsfgCrDr.TextMatrix(1, 1) = ""

            MsfgCrDr.TextMatrix(0, 2) = ""
            MsfgCrDr.TextMatrix(1, 2) = ""
        Else
            If InStr(1, MappedItems, " | ") > 0 Then
                MsfgCrDr.TextMatrix(0, 1) = Mid(MappedItems, 1, InStr(1, MappedItems, " | ") - 1)
                MsfgCrDr.TextMatrix(0, 2) = Mid(MappedIndexes, 1, InStr(1, MappedIndexes, " | ") - 1)
                MsfgCrDr.TextMatrix(1, 1) = Mid(MappedItems, InStr(1, MappedItems, " | ") + Len(" | "))
                MsfgCrDr.TextMatrix(1, 2) = Mid(MappedIndexes, InStr(1, MappedIndexes, " | ") + Len(" | "))
            Else
                If MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 20) = "A" Or MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 20) = "E" Then
                    ' the item should only be mapped for the Dr side
                    MsfgCrDr.TextMatrix(0, 1) = MappedItems
                    MsfgCrDr.TextMatrix(0, 2) = MappedIndexes

                    Call MsfgCrDr_LostFocusEvent(CrDrSelRow)
                ElseIf MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 20) = "L" Or MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 20) = "I" Then
                    ' the item should only be mapped for the Cr side
                    MsfgCrDr.TextMatrix(1, 1) = MappedItems
                    MsfgCrDr.TextMatrix(1, 2) = MappedIndexes
                    Call MsfgCrDr_LostFocusEvent(CrDrSelRow)
                End If
            End If
        End If
        'ChangedIn 1.5.2<--
        Exit Sub
ErrHandler:
        Dim msg As String
        Dim val As Boolean = False
        msg = Err.Description & Space(10) & "RestoreCrDrgrid_frmTB"
        Call MsgLog(msg, val, True)
    End Sub
#End Region
#Region "Function placeCrDrgrid"
    ''' <summary>
    ''' Positions are worked out in twips and converted back to pixels. The overlay opens below the
    ''' current cell, with the cell's width and a height of two rows plus one seventh of a row.
    ''' </summary>
    Public Sub placeCrDrgrid()
        On Error GoTo ErrHandler
        'CHanged In : 1.5.2
        MsfgCrDr.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFgTrialBal.Top) + MSFgTrialBal.CellTop + MSFgTrialBal.CellHeight)
        MsfgCrDr.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(MSFgTrialBal.Left) + MSFgTrialBal.CellLeft)
        MsfgCrDr.Width = VB6.TwipsToPixelsX(MSFgTrialBal.CellWidth)
        MsfgCrDr.Height = VB6.TwipsToPixelsY(rowheight * 2 + rowheight / 7)
        MsfgCrDr.Visible = True
        MsfgCrDr.BringToFront()
        MsfgCrDr.Focus()
        ' When the bottom would fall within three cell heights of the form's bottom edge, the
        ' overlay is moved to sit above the cell instead, 25 twips clear.
        If VB6.PixelsToTwipsY(ScreenTopOf(MsfgCrDr)) + VB6.PixelsToTwipsY(MsfgCrDr.Height) > VB6.PixelsToTwipsY(ScreenTopOf(Me)) + VB6.PixelsToTwipsY(Me.Height) - 3 * MSFgTrialBal.CellHeight Then
            MsfgCrDr.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFgTrialBal.Top) + MSFgTrialBal.CellTop - VB6.PixelsToTwipsY(MsfgCrDr.Height) - 25)
            MsfgCrDr.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(MSFgTrialBal.Left) + MSFgTrialBal.CellLeft)
        End If
        MsfgCrDr.RowHeight(-1) = rowheight
        ' Column 0, the label, gets one fifth of the width, and column 1 gets the rest less one
        ' twenty-fifth of column 0. For 2500 twips this gives 500 and 1980. Column 2 is hidden but
        ' keeps the index.
        MsfgCrDr.ColWidth(0) = VB6.PixelsToTwipsX(MsfgCrDr.Width) / 5
        MsfgCrDr.ColWidth(1) = VB6.PixelsToTwipsX(MsfgCrDr.Width) - MsfgCrDr.ColWidth(0) - (MsfgCrDr.ColWidth(0) / 25)
        MsfgCrDr.ColWidth(2) = 0

        'ChangedIn : 1.5.2<--
        Exit Sub
ErrHandler:
        Dim msg As String
        Dim val As Boolean = False
        msg = Err.Description & Space(10) & "placeCrDrgrid_frmTB"
        Call MsgLog(msg, val, True)

    End Sub
#End Region
#Region "Function Load CrDrgrid"
    ''' <summary>
    ''' Sets up the fixed layout used by every other method here: three columns, with row 0 labelled
    ''' Dr and row 1 labelled Cr.
    ''' </summary>
    Private Sub loadCrDrGrid()
        On Error GoTo ErrHandler
        'ChangedIn : 1.5.2
        MsfgCrDr.Cols = 3
        MsfgCrDr.Rows = 2
        MsfgCrDr.Clear()
        MsfgCrDr.TextMatrix(0, 0) = "Dr"
        MsfgCrDr.TextMatrix(1, 0) = "Cr"
        'ChangedIn : 1.5.2<--
        Exit Sub
ErrHandler:
        Dim msg As String
        Dim val As Boolean = False
        msg = Err.Description & Space(10) & "loadCrDrGrid_frmTB"
        Call MsgLog(msg, val, True)

    End Sub
#End Region
	
#Region "Function UpdateCrDr"
	''' <summary>
	''' Updates the trial balance row only when GetLinkedRow finds a tree row, that is, anything
	''' other than -1. A "#DEFAULT$YES|" tag in column 21 of the saved main grid row, matched
	''' without regard to case, turns on the sixth argument. No return value is set.
	''' </summary>
	Private Function UpdateCrDr(ByRef MapIndex As String, ByRef desc As String, ByRef SavedRow As Integer, ByRef iRow As Integer, ByRef CrDrRowNo As Integer) As Object
		Dim treergrdrownum As Integer
        On Error GoTo ErrHandler
        'Changed In : 1.5.2
        treergrdrownum = GetLinkedRow(frmTBMap.MSFgTree, MapIndex, frmTBMap.MSFgTree.TextMatrix(1, 6), desc, frmTBMap.MSFgTree.TextMatrix(1, 7), frmTBMap.MSFgTree.TextMatrix(1, 13))
        If treergrdrownum <> -1 Then
            If InStr(1, MDIItax.GrdTrBalMain(0).TextMatrix(SavedRow, 21), "#DEFAULT$YES|", CompareMethod.Text) > 0 Then
                Call UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, iRow, desc, treergrdrownum, True, True, CrDrRowNo, False, False)
            Else
                Call UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, iRow, desc, treergrdrownum, True, False, CrDrRowNo, False, False)
            End If
        End If
        'Changed IN : 1.5.2<--
        Exit Function
ErrHandler:
        Dim msg As String
        Dim val As Boolean = False
        msg = Err.Description & Space(10) & "UpdateCrDr"
        Call MsgLog(msg, val, True)

	End Function
#End Region
#Region "Function mapExist"
	''' <summary>
	''' Returns True only when every side with a non-zero amount, Dr in column 8 and Cr in column 9,
	''' has mapping text in column 15. Column 15 holds the Dr and Cr parts joined by " | ".
	''' </summary>
	Private Function mapExist(ByRef rw As Integer, ByRef TrialBalGrd As AxwingridCAERPV1.Axwingrid) As Boolean
		Dim current_Cell As Byte
		On Error GoTo ErrHandler
        'Changed In : 1.5.2
        Dim mapPattern As Integer


        mapPattern = InStr(1, TrialBalGrd.TextMatrix(rw, 15), " | ")
        ' current_Cell counts how many sides have a non-zero amount, and an empty part of the
        ' split text on such a side means there is no mapping.
        If Val(TrialBalGrd.TextMatrix(rw, 8)) <> 0 Then 'if any Mapping found on the DrSide
            current_Cell = current_Cell + 1
            If mapPattern > 0 Then
                If Mid(TrialBalGrd.TextMatrix(rw, 15), 1, mapPattern - 1) = "" Then Exit Function 'there is no mapping on the drSide
            End If
        End If
        If Val(TrialBalGrd.TextMatrix(rw, 9)) <> 0 Then 'if any Mapping found on the CrSide
            current_Cell = current_Cell + 1
            If mapPattern > 0 Then
                If Mid(TrialBalGrd.TextMatrix(rw, 15), mapPattern + Len(" | ")) = "" Then Exit Function 'there is no mapping on the CrSide
            End If
        End If
        ' Two non-zero sides with no separator fails. One non-zero side with empty mapping text
        ' fails. For example, Dr 100, Cr 0 and text "Cash" passes, while Dr 100, Cr 50 and text
        ' "Cash" fails.
        If current_Cell = 2 And mapPattern = 0 Then Exit Function 'this will check the adjacent cell of the selected REVIEW COLUMN for first the non blank entry
        If current_Cell = 1 And TrialBalGrd.TextMatrix(rw, 15) = "" Then Exit Function ' this is for the negative balance


        mapExist = True
        'ChangedIn : 1.5.2<--
        Exit Function
ErrHandler:
        Dim msg As String
        msg = Err.Description & Space(10) & "mapExist"
        Call MsgLog(msg, False, True)
    End Function
#End Region
#Region "Key Down Event"
	''' <summary>
	''' On Delete, clears the mapping of the selected side. An empty side is ignored.
	''' </summary>
	Sub msfgCrDr_keydown_Event(ByRef KeyAscii As Integer)
		On Error GoTo ErrHandler
		Dim mapidx, tGrdrow As String
		If KeyAscii = System.Windows.Forms.Keys.Delete Then 'delete code has been pressed
			'Changed In : 1.5.2
			'Remarks : cr/dr in tb
            If MsfgCrDr.TextMatrix(MsfgCrDr.Row, 1) = "" Then Exit Sub
            tGrdrow = MsfgCrDr.TextMatrix(MsfgCrDr.Row, 2)

            ' The hidden index in column 2 is used to find the tree row before the cells are
            ' cleared. After that point the index can no longer be read.
            mapidx = getIndexRow_frmMapGrd(tGrdrow, frmTBMap.MSFgTree, 8)
            ' An empty description with row 0 removes this side's mapping from the trial balance
            ' row, and the tree row's map value is then set to empty.
            Call UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, MSFgTrialBal.Row, "", 0, False, False, MsfgCrDr.Row, False, False)
            Call setMapValue_thisIndx(frmTBMap.MSFgTree, MSFgTrialBal, mapidx, "", "")

            MsfgCrDr.TextMatrix(MsfgCrDr.Row, 1) = ""
            MsfgCrDr.TextMatrix(MsfgCrDr.Row, 2) = ""
            'ChangedIn : 1.5.2<-
        End If
        Exit Sub
ErrHandler:
        Dim msg As String
		Dim val As Boolean = False
		msg = Err.Description & Space(10) & "msfgCrDr_keydown_Event"
		Call MsgLog(msg, val, True)
    End Sub
#End Region
End Class
