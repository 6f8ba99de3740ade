' Manages the grid of adjustment-entry vouchers on the form. It inserts element, narration, total
' and blank rows, finds rows again after edits, deletes and inserts whole vouchers, renumbers them
' and styles each row kind. From row 8 down, column 1 holds the voucher number, column 9 the row
' kind, column 8 a dotted index and column 10 a merge counter, while row 3 holds '#'-separated
' column tags. The menu handlers first check UnlockWithMsg, then change rows and call
' ArrangeVoucherNumber. The grid routines save AdjExitRowColChange, set it True while they work
' and put the saved value back.
Option Strict Off
Option Explicit On

Imports TelvaNix.modTB
Imports TelvaNix.filemodule
Imports TelvaNix.modFunction
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
#Region "Adjust Entry Screen"
	
	''' <summary>
	''' Inserts one row of kind TempType at TempRow for voucher TempVoucherNo and fills it from the
	''' row-3 tags. TempRow may be an existing row or exactly Rows (append); a larger TempRow leaves
	''' the grid unchanged.
	''' </summary>
	Private Sub CreateNewAdjustEntryRow(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByVal TempRow As Integer, ByRef TempType As String, ByRef TempVoucherNo As Integer)
		On Error GoTo L0
		Dim MaxIndex As Integer
		Dim FirstRowFlg As Boolean
		Dim i As Integer
		Dim j As Integer
		Dim tempDate As String
        Dim MergeCnt As Integer
		Dim PrevExitRowColChange As Boolean
		
		PrevExitRowColChange = AdjExitRowColChange
		AdjExitRowColChange = True
		
		' A TempRow below Rows inserts before the row already there, which shifts that row and all
		' below it down by one.
		If msfgMain.Rows > TempRow Then
			msfgMain.AddItem("", TempRow)
		ElseIf msfgMain.Rows = TempRow Then 
			msfgMain.AddItem("")
		Else
			Exit Sub 'you cannot add the row bcoz adding row anywhere in between row is prohibited.
		End If
		msfgMain.set_RowHeight(TempRow, rowheight)
		' Column 9 is the field every other routine reads to tell element, narration, total and
		' blank rows apart.
		msfgMain.set_TextMatrix(TempRow, 9, TempType)
		
		Select Case TempType
			Case "E"
				' IsThisFirstRowElement also returns the next sub-index through MaxIndex, which
				' starts at 0 here.
				FirstRowFlg = IsThisFirstRowElement(msfgMain, TempRow, TempVoucherNo, MaxIndex)
				For j = 0 To msfgMain.Cols - 1
                    If msfgMain.get_TextMatrix(3, j) <> "" Then
                        ' Wrapping the tag in '#' makes the test match whole tokens only: tag
                        ' "F#D" becomes "#F#D#", which contains "#F#" and "#D#", while "#FD#"
                        ' contains neither.
                        If InStr(1, "#" & msfgMain.get_TextMatrix(3, j) & "#", "#F#") > 0 Then
                            ' F-tagged columns are filled only on a voucher's first element row
                            ' and cleared on every later one.
                            If FirstRowFlg Then
                                If InStr(1, "#" & msfgMain.get_TextMatrix(3, j) & "#", "#D#") > 0 Then
                                    ' The date uses the part of AssYear before its first hyphen,
                                    ' so "2023-24" gives "31-03-2023" before datevalidity formats
                                    ' it; with no hyphen, Mid gets a length of -1 and the error
                                    ' goes to L0.
                                    tempDate = "31-03-" & Mid(AssYear, 1, InStr(1, AssYear, "-") - 1)
                                    msfgMain.set_TextMatrix(TempRow, j, datevalidity(tempDate, 0, 0))
                                ElseIf InStr(1, "#" & msfgMain.get_TextMatrix(3, j) & "#", "#N#") > 0 Then 
                                    msfgMain.set_TextMatrix(TempRow, j, TempVoucherNo)
                                End If
                            Else
                                msfgMain.set_TextMatrix(TempRow, j, "")
                            End If
                        ElseIf InStr(1, "#" & msfgMain.get_TextMatrix(3, j) & "#", "#D#") > 0 Then 
                            tempDate = "31-03-" & Mid(AssYear, 1, InStr(1, AssYear, "-") - 1)
                            msfgMain.set_TextMatrix(TempRow, j, datevalidity(tempDate, 0, 0))
                        ElseIf InStr(1, "#" & msfgMain.get_TextMatrix(3, j) & "#", "#V#") > 0 Then 
                            ' The index is voucher, ".1.", then the next sub-index: for voucher 3
                            ' whose element rows already hold "3.1.1" and "3.1.2", this writes
                            ' "3.1.3".
                            msfgMain.set_TextMatrix(TempRow, j, TempVoucherNo & "." & "1" & "." & MaxIndex)
                        ElseIf InStr(1, "#" & msfgMain.get_TextMatrix(3, j) & "#", "#COLVAL#") > 0 Then 
                            ' A COLVAL tag writes column 1, not column j.
                            msfgMain.set_TextMatrix(TempRow, 1, TempVoucherNo) 'Only this much data to store for total row
                        End If
                    End If
                Next j
			' The narration row gets index "voucher.6" and placeholder text in columns 4 to 7,
			' which AdjustEntryAppearnce greys and merges into one span.
			Case "N"
				msfgMain.set_TextMatrix(TempRow, 1, TempVoucherNo)
				msfgMain.set_TextMatrix(TempRow, 8, TempVoucherNo & "." & "6")
				msfgMain.set_TextMatrix(TempRow, 1, TempVoucherNo)
				msfgMain.set_TextMatrix(TempRow, 4, "Narration ")
                msfgMain.set_TextMatrix(TempRow, 5, "Narration ")
                msfgMain.set_TextMatrix(TempRow, 6, "Narration ")
                msfgMain.set_TextMatrix(TempRow, 7, "Narration ")
                AdjustEntryAppearnce(msfgMain, TempRow)
			' The total row gets index "voucher.4" and the label in column 3.
			Case "T"
				msfgMain.set_TextMatrix(TempRow, 1, TempVoucherNo)
				msfgMain.set_TextMatrix(TempRow, 8, TempVoucherNo & "." & "4")
				msfgMain.set_TextMatrix(TempRow, 3, "Total")
                AdjustEntryAppearnce(msfgMain, TempRow)
            Case "BLANK"
                msfgMain.set_TextMatrix(TempRow, 1, TempVoucherNo)
                AdjustEntryAppearnce(msfgMain, TempRow)
		End Select

        ' Column 10 gets one more than the highest value among element and narration rows:
        ' existing 1, 4 and 2 give 5. The new row's own column 10 is still empty, so it counts as
        ' 0.
        If TempType = "N" Or TempType = "E" Then
            For i = 8 To msfgMain.Rows - 1
                If (msfgMain.get_TextMatrix(i, 9) = "E" Or msfgMain.get_TextMatrix(i, 9) = "N") Then
                    If MergeCnt < Val(msfgMain.get_TextMatrix(i, 10)) Then
                        MergeCnt = Val(msfgMain.get_TextMatrix(i, 10))
                    End If
                End If
            Next i
            MergeCnt = MergeCnt + 1
            msfgMain.set_TextMatrix(TempRow, 10, MergeCnt)
        End If

		AdjExitRowColChange = PrevExitRowColChange
		
		Exit Sub
L0: 
        AdjExitRowColChange = PrevExitRowColChange
        msglog(Err.Description & Space(10) & "CreateNewAdjustEntryRow", False, True)
	End Sub
	
	''' <summary>
	''' Returns True unless another element row of the same voucher already has the voucher number
	''' in column 2, and sets MaxIndex to one past the highest last index segment found on those
	''' rows.
	''' </summary>
	Private Function IsThisFirstRowElement(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByVal TempRow As Integer, ByVal TempVoucherNo As Integer, ByRef MaxIndex As Integer) As Boolean
		On Error GoTo L0
		Dim i As Integer
		Dim PrevIndexNumber As String
		
		IsThisFirstRowElement = True
		' The upward scan covers every row down to 8 and skips non-element rows without stopping.
		For i = TempRow - 1 To 8 Step -1
            If (msfgMain.get_TextMatrix(i, 9) = "E") Then

                If TempVoucherNo = CDbl(msfgMain.get_TextMatrix(i, 1)) Then
                    If TempVoucherNo = Val(msfgMain.get_TextMatrix(i, 2)) Then
                        IsThisFirstRowElement = False
                    End If
                    ' The sub-index is the text after the last dot: "3.1.12" gives the prefix
                    ' "3.1." of 4 characters, so Mid from 5 yields "12".
                    PrevIndexNumber = msfgMain.get_TextMatrix(i, 8)
                    PrevIndexNumber = Mid(PrevIndexNumber, 1, InStrRev(PrevIndexNumber, ".", -1, vbBinaryCompare))
                    If MaxIndex < Val(Mid(msfgMain.get_TextMatrix(i, 8), Len(PrevIndexNumber) + 1)) Then
                        MaxIndex = Val(Mid(msfgMain.get_TextMatrix(i, 8), Len(PrevIndexNumber) + 1))
                    End If
                End If
            End If
		Next 
		
		' The downward scan stops at the first non-element row, so only the contiguous element
		' block below is seen.
		For i = TempRow + 1 To msfgMain.Rows - 1
            If (msfgMain.get_TextMatrix(i, 9) = "E") Then
                If TempVoucherNo = Val(msfgMain.get_TextMatrix(i, 1)) Then
                    If TempVoucherNo = Val(msfgMain.get_TextMatrix(i, 2)) Then
                        IsThisFirstRowElement = False
                    End If
                    PrevIndexNumber = msfgMain.get_TextMatrix(i, 8)
                    PrevIndexNumber = Mid(PrevIndexNumber, 1, InStrRev(PrevIndexNumber, ".", -1, vbBinaryCompare))
                    If MaxIndex < Val(Mid(msfgMain.get_TextMatrix(i, 8), Len(PrevIndexNumber) + 1)) Then
                        MaxIndex = Val(Mid(msfgMain.get_TextMatrix(i, 8), Len(PrevIndexNumber) + 1))
                    End If
                End If
            Else
                Exit For
            End If
		Next 
		' With no matching rows MaxIndex goes from 0 to 1; on error it is left without this
		' increment.
		MaxIndex = MaxIndex + 1
		Exit Function
L0: 
        msglog(Err.Description & Space(10) & "IsThisFirstRowElement", False, True)
	End Function
	
	''' <summary>
	''' Writes 0 to 9 into row 1 across columns 2 to 7 and 9 to 12; column 8 is skipped, so column 9
	''' gets 6.
	''' </summary>
	Private Sub SetAdjustmentEntryColumn(ByRef msfgMain As AxwingridCAERPV1.Axwingrid)
		On Error GoTo L0
		
		msfgMain.set_TextMatrix(1, 2, CByte(0))
		msfgMain.set_TextMatrix(1, 3, CByte(1))
		msfgMain.set_TextMatrix(1, 4, CByte(2))
		msfgMain.set_TextMatrix(1, 5, CByte(3))
		msfgMain.set_TextMatrix(1, 6, CByte(4))
		msfgMain.set_TextMatrix(1, 7, CByte(5))
		msfgMain.set_TextMatrix(1, 9, CByte(6))
		msfgMain.set_TextMatrix(1, 10, CByte(7))
		msfgMain.set_TextMatrix(1, 11, CByte(8))
		msfgMain.set_TextMatrix(1, 12, CByte(9))
		
		Exit Sub
L0: 
        msglog(Err.Description & Space(10) & "SetAdjustmentEntryColumn", False, True)
	End Sub
	
    Private Sub MsfgClosingEntry_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MsfgClosingEntry.RowColChange
        On Error GoTo L0

        AdjustmentEntryRowColChange(MsfgClosingEntry)

        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "MsfgClosingEntry_RowColChange", False, True)
    End Sub
	
	''' <summary>
	''' Reopens the voucher under the cursor: its total and blank rows are taken out, narrations are
	''' hidden, and only this voucher's narration row is shown again.
	''' </summary>
	Private Sub EditAdjustmentEntry(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, Optional ByRef CreateFlg As Boolean = False)
		On Error GoTo L0
		Dim TempRow As Integer
		Dim TempCol As Integer
		Dim TempVoucherNo As Integer
		Dim TempIndex As String
		Dim PrevExitRowColChange As Boolean
		
		PrevExitRowColChange = AdjExitRowColChange
		AdjExitRowColChange = True
		AdjTotalLedger = False
		
		TempRow = msfgMain.Row
		TempCol = msfgMain.Col
		' The column-8 index is kept because removing rows can shift the current row;
		' GetAdjustEntryRowNumber uses it to find the same row afterwards.
		TempVoucherNo = Val(msfgMain.get_TextMatrix(TempRow, 1))
		TempIndex = msfgMain.get_TextMatrix(TempRow, 8)
		
		' Rows with no voucher number (empty or 0) are left as they are.
		If TempVoucherNo > 0 Then
			'delete the following two row
			'total and blank row
			RemoveTotalRow(msfgMain, msfgMain.Row, CreateFlg)
            RemoveBlankLedgerRow(msfgMain, msfgMain.Row, CreateFlg)
            HideNarration(msfgMain, False, False)
            ShowNarration(msfgMain, msfgMain.Row)

            TempRow = msfgMain.Row
			TempRow = GetAdjustEntryRowNumber(msfgMain, TempRow, TempIndex)
			msfgMain.Row = TempRow
			msfgMain.Col = TempCol
		End If
		AdjExitRowColChange = PrevExitRowColChange
		
		Exit Sub
L0: 
        AdjExitRowColChange = PrevExitRowColChange
        msglog(Err.Description & Space(10) & "EditAdjustmentEntry", False, True)
	End Sub
	
	''' <summary>
	''' Finds the row whose column 8 equals tempIndex, considering only rows with a non-empty column
	''' 1, searching upward from TempOldRow first and then downward.
	''' </summary>
	Private Function GetAdjustEntryRowNumber(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByVal TempOldRow As Integer, ByRef tempIndex As String) As Integer
		On Error GoTo L0
		Dim i, DefaultPrevRow As Integer
		
		DefaultPrevRow = TempOldRow
		For i = TempOldRow To 8 Step -1
			If Trim(msfgMain.get_TextMatrix(i, 1)) <> "" Then
				If msfgMain.get_TextMatrix(i, 8) = tempIndex Then
					DefaultPrevRow = i
					Exit For
				End If
			End If
		Next 
		
		' The downward search runs when the upward one found nothing or matched TempOldRow itself.
		' With no match at all TempOldRow is returned; on error the result is 0.
		If TempOldRow = DefaultPrevRow Then
			For i = TempOldRow To msfgMain.Rows - 1
				If Trim(msfgMain.get_TextMatrix(i, 1)) <> "" Then
					If msfgMain.get_TextMatrix(i, 8) = tempIndex Then
						DefaultPrevRow = i
						Exit For
					End If
				End If
			Next 
		End If
		GetAdjustEntryRowNumber = DefaultPrevRow
		Exit Function
L0: 
        msglog(Err.Description & Space(10) & "GetAdjustEntryRowNumber", False, True)
	End Function
	
	''' <summary>
	''' Passes False as the second argument; cmdShowNarration_Click passes True.
	''' </summary>
	Private Sub cmdhideblankNarration_click()
		On Error GoTo L0
        HideNarration(MsfgAdjEntry, False, False)
		
		Exit Sub
L0: 
        msglog(Err.Description & Space(10) & "cmdhideblankNarration_click", False, True)
	End Sub
	
	Private Sub cmdShowNarration_Click()
		On Error GoTo L0
        HideNarration(MsfgAdjEntry, True, False)       'It will make the narration visible
		
		Exit Sub
L0: 
        msglog(Err.Description & Space(10) & "cmdShowNarration_Click", False, True)
	End Sub
	
	''' <summary>
	''' Gives back standard height to the first narration row of TempRow's voucher at or below
	''' TempRow. Rows of other vouchers are skipped, not treated as an end, and a voucher of 0 does
	''' nothing.
	''' </summary>
	Private Sub ShowNarration(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByVal TempRow As Integer)
		On Error GoTo L0
		Dim i As Integer
		Dim TempVoucherNo As Integer
		
		TempVoucherNo = Val(msfgMain.get_TextMatrix(TempRow, 1))
		If TempVoucherNo = 0 Then Exit Sub
		For i = TempRow To msfgMain.Rows - 1
            If Val(msfgMain.get_TextMatrix(i, 1)) = Val(msfgMain.get_TextMatrix(TempRow, 1)) Then
                If msfgMain.get_TextMatrix(i, 9) = "N" Then
                    msfgMain.set_RowHeight(i, rowheight)
                    Exit For
                End If
            End If
		Next 
		
		Exit Sub
L0: 
        msglog(Err.Description & Space(10) & "ShowNarration", False, True)
	End Sub
	
    ''' <summary>
    ''' CreateFlg True is handed on to the total and blank row removal done in EditAdjustmentEntry.
    ''' </summary>
    Public Sub mnuEditVouch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEditVouch.Click
        On Error GoTo L0
        If Not UnlockWithMsg(Me, 1, False, False) Then
            Exit Sub
        End If
        EditAdjustmentEntry(MsfgAdjEntry, True)

        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "mnuEditVouch_Click", False, True)
    End Sub
	
    ''' <summary>
    ''' Removes every row of the voucher under the cursor, then resets and renumbers the grid; both
    ''' steps also run when nothing was deleted.
    ''' </summary>
    Public Sub mnuDelVouch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDelVouch.Click
        On Error GoTo L0
        Dim i As Integer
        Dim TempVoucherNo As String

        If Not UnlockWithMsg(Me, 1, False, False) Then
            Exit Sub
        End If
        ' Val then CStr turns the cell into a plain number, which the loops below compare with the
        ' raw column-1 text.
        TempVoucherNo = CStr(Val(MsfgAdjEntry.get_TextMatrix(MsfgAdjEntry.Row, 1)))

        If CDbl(TempVoucherNo) > 0 Then
            i = MsfgAdjEntry.Row
            'If you want to delete the voucher from the top, then first remove at the bottom
            While i < MsfgAdjEntry.Rows
                If MsfgAdjEntry.get_TextMatrix(i, 1) = TempVoucherNo Then
                    MsfgAdjEntry.RemoveItem(i)
                Else
                    Exit While
                End If
            End While

            ' Upward removal skips rows with a higher number and stops at the first lower one, and
            ' an empty cell counts as 0.
            For i = MsfgAdjEntry.Row - 1 To 8 Step -1
                If MsfgAdjEntry.get_TextMatrix(i, 1) = TempVoucherNo Then
                    MsfgAdjEntry.RemoveItem(i)
                ElseIf Val(MsfgAdjEntry.get_TextMatrix(i, 1)) < CDbl(TempVoucherNo) Then 
                    Exit For
                End If
            Next i

        End If
        DefaultAdjustEntry(MsfgAdjEntry, 0)
        ArrangeVoucherNumber(MsfgAdjEntry)

        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "mnuDelVouch_Click", False, True)
    End Sub
	
	''' <summary>
	''' Numbers vouchers 1, 2, 3 in row order, calling ChangeVoucherNo once at the first row of each
	''' run. Column-1 values 2, 2, 5, 5, 7 give calls with old/new 2/1, 5/2 and 7/3. Leading rows
	''' valued 0 start no run, and a number that appears again after a different one starts a new
	''' run.
	''' </summary>
	Private Sub ArrangeVoucherNumber(ByRef msfgMain As AxwingridCAERPV1.Axwingrid)
		On Error GoTo L0
		Dim i As Integer
		Dim TempOldVoucherNo, TempNewVoucherNo As Integer
		
		For i = 8 To msfgMain.Rows - 1
			If Val(msfgMain.get_TextMatrix(i, 1)) <> TempOldVoucherNo Then
				TempNewVoucherNo = TempNewVoucherNo + 1
				TempOldVoucherNo = Val(msfgMain.get_TextMatrix(i, 1))
				ChangeVoucherNo(msfgMain, i, TempOldVoucherNo, TempNewVoucherNo)
			End If
		Next 
		Exit Sub
L0: 
        msglog(Err.Description & Space(10) & "ArrangeVoucherNumber", False, True)
	End Sub
	
    ''' <summary>
    ''' Inserts a new voucher just above the voucher under the cursor.
    ''' </summary>
    Public Sub mnuInVouchAbove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuInVouchAbove.Click
        On Error GoTo L0
        Dim i, TempVoucherNo, MaxVoucherNo As Integer
        Dim DefaultFirstRow As Integer

        If Not UnlockWithMsg(Me, 1, False, False) Then
            Exit Sub
        End If
        TempVoucherNo = Val(MsfgAdjEntry.get_TextMatrix(MsfgAdjEntry.Row, 1))
        If TempVoucherNo > 0 Then
            ' The loop does not exit early, so the topmost row at or above the cursor with this
            ' voucher number becomes the insertion row.
            For i = MsfgAdjEntry.Row To 8 Step -1
                If TempVoucherNo = Val(MsfgAdjEntry.get_TextMatrix(i, 1)) Then
                    DefaultFirstRow = i
                End If
            Next i

            ' The new voucher takes one more than the highest column-2 value (5 gives 6), so it
            ' cannot clash with an existing number before ArrangeVoucherNumber renumbers
            ' everything.
            For i = 8 To MsfgAdjEntry.Rows - 1
                If MaxVoucherNo < Val(MsfgAdjEntry.get_TextMatrix(i, 2)) Then
                    MaxVoucherNo = Val(MsfgAdjEntry.get_TextMatrix(i, 2))
                End If
            Next i
            MaxVoucherNo = MaxVoucherNo + 1

            Call CreateNewAdjustEntry(MsfgAdjEntry, MaxVoucherNo, DefaultFirstRow)

        End If
        ArrangeVoucherNumber(MsfgAdjEntry)
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "mnuInVouchAbove_Click", False, True)
    End Sub

    ''' <summary>
    ''' Styles one row when TempRow is above 0, or every row from 8 otherwise. The loop runs only
    ''' when Rows exceeds 8, so a grid with fewer rows gets no styling even for a given TempRow.
    ''' </summary>
    Private Sub AdjustEntryAppearnce(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, Optional ByRef TempRow As Integer = 0, Optional ByRef TrueColor As Boolean = False, Optional ByRef tempStr As String = "")
        On Error GoTo L0
        Dim i, DefaultAlign As Integer
        Dim PrevExitRowColChange As Boolean
        Dim TempArr() As String

        PrevExitRowColChange = AdjExitRowColChange
        AdjExitRowColChange = True
        AdjTotalLedger = False
        'TempRow = 0 default parameter value
        'TrueColor = False default parameter value
        'In each rowcolchange it is not neccessary that we loop from begning to end.
        '   at that time we have a Temprow, for which is going to be set the appearnce
        For i = 8 To msfgMain.Rows - 1
            If TempRow > 0 Then i = TempRow
            If msfgMain.get_TextMatrix(i, 9) = "E" Then
                If Trim(tempStr) <> "" Then
                    ' Adding "||" makes sure TempArr(1) exists: "RED|5" splits into "RED", "5",
                    ' "", "". A tempStr of just "RED" leaves TempArr(1) empty, and CInt then
                    ' raises an error that goes to L0.
                    TempArr = Split(tempStr & "||", "|")
                    If TempArr(0) = "NORMAL" Then
                        msfgMain.Row = i 'set back into the element appearance
                        ' The repeat fill style makes the Cell properties apply to the whole
                        ' selected range, not just one cell.
                        msfgMain.FillStyle = CInt(wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat)
                        msfgMain.Col = CInt(TempArr(1))
                        msfgMain.CellForeColor = System.Drawing.ColorTranslator.FromOle((RGB(0, 0, 0)))
                    ElseIf TempArr(0) = "RED" Then 
                        msfgMain.Row = i
                        msfgMain.FillStyle = CInt(wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat)
                        msfgMain.Col = CInt(TempArr(1))
                        msfgMain.CellForeColor = System.Drawing.ColorTranslator.FromOle((RGB(255, 60, 60)))
                    End If
                End If
            ElseIf msfgMain.get_TextMatrix(i, 9) = "N" Then 
                msfgMain.Row = i
                msfgMain.FillStyle = CInt(wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat)
                msfgMain.Col = 4
                ' The alignment read from column 4 is applied across columns 4 to the last.
                DefaultAlign = msfgMain.CellAlignment
                msfgMain.Col = 4
                msfgMain.ColSel = msfgMain.Cols - 1
                msfgMain.CellAlignment = (DefaultAlign)
                ' And binds before Or, so the placeholder is always light grey, an empty narration
                ' is light grey only when TrueColor is False, and typed text is darker.
                If msfgMain.get_TextMatrix(i, 4) = "Narration " Or Trim(msfgMain.get_TextMatrix(i, 4)) = "" And TrueColor = False Then
                    msfgMain.CellForeColor = System.Drawing.ColorTranslator.FromOle((RGB(150, 150, 150)))
                Else
                    msfgMain.CellForeColor = System.Drawing.ColorTranslator.FromOle((RGB(90, 90, 90)))
                End If
                ' Merging this row lets the identical placeholder cells in columns 4 to 7 show as
                ' one span.
                msfgMain.MergeCells = CInt(wingridCAERPV1.FlexMergeCellsConstants.flexMergeRestrictRows)
                msfgMain.set_MergeRow(i, True)
            ElseIf msfgMain.get_TextMatrix(i, 9) = "T" Then 
                msfgMain.Row = i
                msfgMain.FillStyle = CInt(wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat)
                msfgMain.Col = 3
                msfgMain.ColSel = 7
                msfgMain.CellFontBold = True
            ElseIf msfgMain.get_TextMatrix(i, 9) = "BLANK" Then 
                ' A blank row is one eighth of normal height with a grey background over every
                ' column: a rowheight of 240 gives 30.
                msfgMain.set_RowHeight(i, CInt(rowheight / 8))
                msfgMain.Row = i
                msfgMain.Col = 0
                msfgMain.ColSel = msfgMain.Cols - 1
                msfgMain.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(192, 192, 192))
            End If
            If TempRow > 0 Then Exit For
        Next i
        AdjExitRowColChange = PrevExitRowColChange
        Exit Sub
L0:
        AdjExitRowColChange = PrevExitRowColChange
        msglog(Err.Description & Space(10) & "AdjustEntryAppearnce", False, True)
    End Sub
#End Region
End Class
