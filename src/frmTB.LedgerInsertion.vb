' Inserts a new ledger row into the trial balance grid next to the selected row, giving it the
' next free dotted index and a nature code, and separately recomputes the P&L appropriation head
' total. ToInsertLedger turns the selected row into a target prefix held in the form-level
' ShiftIndex. InsertLedger then gets a nature from CheckMovePossible and a new index from
' GetNewIndex, and hands both to InsertRowAndFillDetailsInTB. Column 11 holds the dotted index, 18
' the row kind (Y, H or N), 19 a resource name and 20 a nature code. CheckMovePossible reads
' ShiftIndex, so ShiftIndex must be set before it runs.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	'Module level variables
	
	Private Function ToInsertLedger(ByVal MSFgTrialBal As AxwingridCAERPV1.Axwingrid, Optional ByRef LedBelowGrp As Boolean = False) As Integer
		On Error GoTo ErrHandler
        Dim TempCol As String
        ' Returns -1 when column 18 of the selected row is not Y, H or N. Otherwise it returns
        ' InsertLedger's result, which is 0 when that call stops early.
        ToInsertLedger = -1
		' Y and H rows take the new ledger as a child, so row "1.2" gives "1.2.". With LedBelowGrp
		' set it becomes a sibling instead, giving "1.". An N row always gives a sibling prefix,
		' so "1.2.3" gives "1.2.".
		If MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18) = "Y" Or MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18) = "H" Then
			
			If LedBelowGrp = False Then
				ShiftIndex = MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 11) & "."
			Else
				ShiftIndex = Mid(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 11), 1, InStrRev(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 11), "."))
			End If
			
		ElseIf MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 18) = "N" Then
			ShiftIndex = MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 11)
			ShiftIndex = Mid(ShiftIndex, 1, InStrRev(ShiftIndex, "."))

		Else
			Exit Function
		End If
        ' The grid column is saved before InsertLedger and restored after it, so focus returns to
        ' the column the user was in.
        TempCol = CStr(MSFgTrialBal.Col)
		' ShiftIndex is passed ByRef, so after this call it holds the full new index, e.g.
		' "1.2.4", not just the prefix.
		ToInsertLedger = InsertLedger(MSFgTrialBal, MSFgTrialBal.Row, ShiftIndex, LedBelowGrp)
        MSFgTrialBal.Col = CInt(TempCol)
        Exit Function
ErrHandler:
		msglog(Err.Description & Space(10) & "ToInsertLedger", False, True)
	End Function
	
	''' <summary>
	''' Returns the row where the new ledger was inserted, or 0 when no index or nature code could
	''' be found.
	''' </summary>
	Private Function InsertLedger(ByVal MSFgTrialBal As AxwingridCAERPV1.Axwingrid, ByVal RowNumber As Integer, ByRef tempIndex As String, Optional ByRef LedBelowGrp As Boolean = False) As Integer
		On Error GoTo ErrHandler
        Dim i As Integer
		Dim TempLedger As String
		Dim SpaceStr As String
		Dim DupLed As String
		Dim MsgBuild As Boolean
		MsgBuild = True
		If MSFgTrialBal.get_TextMatrix(RowNumber, 18) = "Y" Or MSFgTrialBal.get_TextMatrix(RowNumber, 18) = "H" Then
			' The appended "*" is cut off again inside GetNewIndex, so the scan uses the bare
			' prefix.
			tempIndex = tempIndex & "*"
			' With an empty old nature, CheckMovePossible returns this row's nature, or its
			' parent's for an N row, unless the stock-group check refuses the move.
			DupLed = CheckMovePossible(MSFgTrialBal, MSFgTrialBal.get_TextMatrix(RowNumber, 11), "", MsgBuild, RowNumber)
			tempIndex = GetNewIndex(MSFgTrialBal, tempIndex, 11, RowNumber)
		ElseIf MSFgTrialBal.get_TextMatrix(RowNumber, 18) = "N" Then
			tempIndex = tempIndex & "*"
			tempIndex = GetNewIndex(MSFgTrialBal, tempIndex, 11, RowNumber)
			DupLed = CheckMovePossible(MSFgTrialBal, MSFgTrialBal.get_TextMatrix(RowNumber, 11), "", MsgBuild, RowNumber)
		Else
			Exit Function
		End If
		' GetNewIndex returns empty when IsNormalIndex rejects the candidate, and
		' CheckMovePossible returns empty when it refuses. In either case the user is warned and
		' nothing is inserted.
		If Trim(tempIndex) = "" Or Trim(DupLed) = "" Then
			MsgWelrezo("353", "Ledger", "Ledger", "")
			Exit Function
		End If
		' Indentation is three spaces per dot in the new index, so "1.2.4" with two dots gets six
		' spaces.
		SpaceStr = Space(3 * (Len(tempIndex) - Len(Replace(tempIndex, ".", ""))))
		' A child goes directly below the selected row. A sibling's row comes from
		' GetNextIndexRow.
		If LedBelowGrp = False Then
			RowNumber = RowNumber + 1
		Else
			RowNumber = GetNextIndexRow(MSFgTrialBal, RowNumber)
		End If
		InsertLedger = RowNumber
		
		InsertRowAndFillDetailsInTB(MSFgTrialBal, RowNumber, SpaceStr, DupLed, tempIndex, True, False)
        Exit Function
ErrHandler:
		msglog(Err.Description & Space(10) & "InsertLedger", False, True)
	End Function
	
	''' <summary>
	''' Returns the nature code the row at ToRownum can carry, or empty when the move is refused.
	''' When msgflg is set and the trial balance is not vertical, it first applies the stock-group
	''' rule. It then reads the row's nature and, if TempOldNature is given, reconciles the two.
	''' </summary>
	Private Function CheckMovePossible(ByVal MSFgTrialBal As AxwingridCAERPV1.Axwingrid, ByVal ToIndex As String, ByRef TempOldNature As String, ByRef msgflg As Boolean, ByRef ToRownum As Integer) As String
		On Error GoTo ErrHandler
		Dim CheckMove As Boolean
		Dim FromMainGrpNature As String
        Dim i As Integer
		Dim rsTemp As ADODB.Recordset
		Dim FromGrp As String
		Dim ToGrp As String
        Dim TempStr As String
        Dim RetStr As String
		RetStr = ""
		Dim ToGrpOPStk As String
		Dim ToGrpClStk As String
		Dim FrmGrpOPStk As String
		Dim FrmGrpClStk As String
        Dim RtnValue As VariantType
        Dim Cnt As Integer
        Dim FromGrpStockFlg As Boolean
        Dim ToGrpStockFlg As Boolean
        Dim RecFound As Boolean
        Dim CndtnFlg As Boolean
        Dim ToParRowNumber As Integer
		FromMainGrpNature = ""
		ToGrpOPStk = ""
		ToGrp = ""
		FrmGrpOPStk = ""
		FrmGrpClStk = ""
		FromGrp = ""
		
		Dim Text As String
		Dim Title As String
		Dim Msg As String
		Dim Ans As MsgBoxResult
		' Finds the index rows of four stock group heads by matching column 19 against the stock
		' resource names. Each index keeps a trailing dot so that a prefix test does not match "3"
		' against "30".
		If msgflg And IsTBvertical = False Then
			For i = 8 To MSFgTrialBal.Rows - 1
				If UCase(Trim(MSFgTrialBal.get_TextMatrix(i, 19))) = UCase(Trim(sOpStkresName)) Then
					ToGrpOPStk = Trim(MSFgTrialBal.get_TextMatrix(i, 11)) & "."
				ElseIf UCase(Trim(MSFgTrialBal.get_TextMatrix(i, 19))) = UCase(Trim(sClStkResName)) Then
					ToGrpClStk = Trim(MSFgTrialBal.get_TextMatrix(i, 11)) & "."
				ElseIf UCase(Trim(MSFgTrialBal.get_TextMatrix(i, 19))) = UCase(Trim(sOpStkManuACresName)) Then
					FrmGrpOPStk = Trim(MSFgTrialBal.get_TextMatrix(i, 11)) & "."
				ElseIf UCase(Trim(MSFgTrialBal.get_TextMatrix(i, 19))) = UCase(Trim(sClStkManuACResName)) Then
					FrmGrpClStk = Trim(MSFgTrialBal.get_TextMatrix(i, 11)) & "."
				End If
			Next
			' CndtnFlg marks that the target prefix ShiftIndex lies under one of those groups.
			' RecFound is set for the two groups found by the opening-stock names. The extra dot
			' keeps the test working whether or not ShiftIndex already ends in a dot, since "3."
			' becomes "3.." and still starts with "3.".
			CndtnFlg = False
			RecFound = False
			If ToGrpOPStk <> "" And InStr(1, ShiftIndex & ".", ToGrpOPStk) = 1 Then
				CndtnFlg = True
				RecFound = True
			ElseIf ToGrpClStk <> "" And InStr(1, ShiftIndex & ".", ToGrpClStk) = 1 Then
				CndtnFlg = True
			ElseIf FrmGrpOPStk <> "" And InStr(1, ShiftIndex & ".", FrmGrpOPStk) = 1 Then
				CndtnFlg = True
				RecFound = True
			ElseIf FrmGrpClStk <> "" And InStr(1, ShiftIndex & ".", FrmGrpClStk) = 1 Then
				CndtnFlg = True
			End If
			' ToIndex must then also lie under a stock group, and ToGrpStockFlg must equal
			' RecFound, so opening pairs with opening and closing with closing. Otherwise message
			' 2032 is shown and empty is returned.
			If CndtnFlg = True Then
				FromGrpStockFlg = False
				ToGrpStockFlg = False
				If ToGrpOPStk <> "" And InStr(1, ToIndex & ".", ToGrpOPStk) = 1 Then
					FromGrpStockFlg = True
					ToGrpStockFlg = True
				ElseIf ToGrpClStk <> "" And InStr(1, ToIndex & ".", ToGrpClStk) = 1 Then
					FromGrpStockFlg = True
				ElseIf FrmGrpOPStk <> "" And InStr(1, ToIndex & ".", FrmGrpOPStk) = 1 Then
					FromGrpStockFlg = True
					ToGrpStockFlg = True
				ElseIf FrmGrpClStk <> "" And InStr(1, ToIndex & ".", FrmGrpClStk) = 1 Then
					FromGrpStockFlg = True
				End If
				If FromGrpStockFlg = False Or (FromGrpStockFlg = True And RecFound <> ToGrpStockFlg) Then
					MsgWelrezo("2032", "", "", "")
					Exit Function
				End If
			End If
		End If
		
		' The nature comes from column 20, except that an H row's nature is looked up by index
		' through getGrpNature. An N row uses its parent row's nature, and an N row without a
		' parent (-1) leaves the nature empty.
		If MSFgTrialBal.get_TextMatrix(ToRownum, 18) = "N" Then
			ToParRowNumber = GetParentRow(MSFgTrialBal, ToRownum, 8)
			If ToParRowNumber <> "-1" Then
				If MSFgTrialBal.get_TextMatrix(ToParRowNumber, 18) = "H" Then
					FromMainGrpNature = getGrpNature(MSFgTrialBal.get_TextMatrix(ToParRowNumber, 11))
				Else
					FromMainGrpNature = MSFgTrialBal.get_TextMatrix(ToParRowNumber, 20)
				End If
			End If
		ElseIf MSFgTrialBal.get_TextMatrix(ToRownum, 18) = "Y" Then
			FromMainGrpNature = MSFgTrialBal.get_TextMatrix(ToRownum, 20)
		ElseIf MSFgTrialBal.get_TextMatrix(ToRownum, 18) = "H" Then
			FromMainGrpNature = getGrpNature(MSFgTrialBal.get_TextMatrix(ToRownum, 11))
		End If
		' With no old nature, the row's own nature is returned, which is the path InsertLedger
		' uses. Equal natures return the old nature unchanged. The pairs A/E and I/L, in either
		' order, return empty without a message.
		If TempOldNature <> "" Then
			If FromMainGrpNature <> TempOldNature Then
				If (FromMainGrpNature = "A" And TempOldNature = "E") Or (FromMainGrpNature = "E" And TempOldNature = "A") Or (FromMainGrpNature = "I" And TempOldNature = "L") Or (FromMainGrpNature = "L" And TempOldNature = "I") Then
					Exit Function
				Else
					' Other differing pairs need a Yes to message 354 when msgflg is set.
					' Declining falls through to the end and returns empty.
					If msgflg = True Then
						FromGrp = GetHeaderName(FromMainGrpNature)
						ToGrp = GetHeaderName(TempOldNature)
						Text = MsgWelrezo("354", "FromGrpName | TogrpName", ToGrp & "|" & FromGrp, "")
						If Text = VB.Constants.vbYes Then
							CheckMove = True
						End If
					Else
						CheckMove = True
					End If
					
					If CheckMove = True Then
						If FromMainGrpNature = "A" And TempOldNature = "I" Then
							Exit Function
						ElseIf FromMainGrpNature = "L" And TempOldNature = "E" Then
							Exit Function
						ElseIf FromMainGrpNature = "I" And TempOldNature = "A" Then
							Exit Function
						ElseIf FromMainGrpNature = "E" And TempOldNature = "L" Then
							Exit Function
						End If
						CheckMovePossible = TempOldNature
						Exit Function
					End If
				End If
			Else
				CheckMovePossible = TempOldNature
				Exit Function
			End If
		Else
			CheckMovePossible = FromMainGrpNature
			Exit Function
		End If
		
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckMovePossible", False, True)
	End Function
	''' <summary>
	''' Returns tempIndex followed by one more than the highest number found directly under it. It
	''' scans rows Rowid to EndRow, then back up to row 8, and returns empty if IsNormalIndex
	''' rejects the result.
	''' </summary>
	Private Function GetNewIndex(ByVal MSFgTrialBal As AxwingridCAERPV1.Axwingrid, ByVal tempIndex As String, ByVal MainIndex As Integer, ByRef Rowid As Integer, Optional ByVal EndRow As Integer = -1) As String
		On Error GoTo ErrHandler
        Dim RetStr As String = ""
        Dim tempcount As Short = 0 ' To store temp value of the Counter
        Dim RecLoop As Integer
        Dim TempStr As String
        If EndRow = -1 Then
            EndRow = MSFgTrialBal.Rows - 1
        End If
        ' Everything from "*" on is dropped, so "1.2.*" is searched as "1.2.".
        If InStr(1, tempIndex, "*") > 0 Then
            tempIndex = Mid(tempIndex, 1, InStr(1, tempIndex, "*") - 1)
        End If
        For RecLoop = Rowid To EndRow
            If tempIndex = Microsoft.VisualBasic.Left(MSFgTrialBal.get_TextMatrix(RecLoop, MainIndex), Len(tempIndex)) Then
                TempStr = Mid(MSFgTrialBal.get_TextMatrix(RecLoop, MainIndex), Len(tempIndex) + 1)
                If InStr(1, TempStr, ".") > 0 Then
                    TempStr = Mid(TempStr, 1, InStr(1, TempStr, ".") - 1)
                End If
                ' tempcount is a Short, so a segment above 32767 raises an error that is logged
                ' and leaves the result empty.
                If Val(TempStr) > tempcount Then
                    tempcount = Val(TempStr)
                End If
            End If
        Next
        ' Rows above Rowid are searched too, because earlier rows can already use numbers under
        ' the same prefix.
        For RecLoop = Rowid - 1 To 8 Step -1
            If tempIndex = Microsoft.VisualBasic.Left(MSFgTrialBal.get_TextMatrix(RecLoop, MainIndex), Len(tempIndex)) Then
                TempStr = Mid(MSFgTrialBal.get_TextMatrix(RecLoop, MainIndex), Len(tempIndex) + 1)
                If InStr(1, TempStr, ".") > 0 Then
                    TempStr = Mid(TempStr, 1, InStr(1, TempStr, ".") - 1)
                End If
                If Val(TempStr) > tempcount Then
                    tempcount = Val(TempStr)
                End If
            End If
        Next
        tempcount = tempcount + 1
        If IsNormalIndex(tempIndex & CStr(tempcount)) Then
            GetNewIndex = tempIndex & CStr(tempcount)
            Exit Function
        End If
        Exit Function
ErrHandler:
		msglog(Err.Description & Space(10) & "GetNewIndex", False, True)
	End Function
    ''' <summary>
    ''' Sets the P&amp;L appropriation head row to the net of the block of rows indexed under it. It
    ''' uses columns 8 and 9, or columns 1 and 2 when PrevYrFlag is set.
    ''' </summary>
    Private Sub PLgrpTotal(ByRef MsfgTBGrid As AxwingridCAERPV1.Axwingrid, _
    Optional ByRef RoundOffFlag As Boolean = False, Optional ByRef PrevYrFlag As Boolean = False, Optional ByVal PLRowNum As Integer = -1)
        On Error GoTo ErrHandler
        Dim PosCol As Short
        Dim negCol As Short
        Dim Row As Integer
        Dim StrPL As String
        Dim HeadName As String
        Dim RowNum As Integer
        Dim StrTemp As String
        Dim Amt As Double
        Dim OppAmt As Double
        StrPL = ""
        If PrevYrFlag = True Then
            PosCol = 1
            negCol = 2
        Else
            PosCol = 8
            negCol = 9
        End If
        HeadName = UCase(GetResNamePLApp)
        ' Without PLRowNum, the head is found bottom-up by its resource name in column 19, and it
        ' also needs the label in column 4 or a vertical trial balance. StrPL is set only when the
        ' next row's index starts with the head's index.
        If PLRowNum = -1 Then
            For RowNum = MsfgTBGrid.Rows - 1 To 8 Step -1
                If UCase(Trim(MsfgTBGrid.get_TextMatrix(RowNum, 19))) = HeadName Then
                    If UCase(Trim(MsfgTBGrid.get_TextMatrix(RowNum, 4))) = UCase("P&L appropriation entries") Or IsTBvertical Then
                        If RowNum < MsfgTBGrid.Rows - 1 Then
                            If InStr(1, Trim(MsfgTBGrid.get_TextMatrix(RowNum + 1, 11)), Trim(MsfgTBGrid.get_TextMatrix(RowNum, 11)), vbTextCompare) = 1 Then
                                StrPL = Trim(MsfgTBGrid.get_TextMatrix(RowNum, 11))
                            End If
                        End If
                        Row = RowNum
                        Exit For
                    End If
                End If
            Next
        Else
            Row = PLRowNum
            StrPL = Trim(MsfgTBGrid.get_TextMatrix(Row, 11))
        End If
        ' The first row below decides which column counts as positive. If that row has a value
        ' only in the second column, the two columns are swapped, so the net lands on the side
        ' that row uses.
        If StrPL <> "" Then
            If Trim(MsfgTBGrid.get_TextMatrix(Row + 1, PosCol)) <> "" Then
                If PrevYrFlag = True Then
                    PosCol = 1
                    negCol = 2
                Else
                    PosCol = 8
                    negCol = 9
                End If
            ElseIf Trim(MsfgTBGrid.get_TextMatrix(Row + 1, negCol)) <> "" Then
                If PrevYrFlag = True Then
                    PosCol = 2
                    negCol = 1
                Else
                    PosCol = 9
                    negCol = 8
                End If
            End If
            ' Each row whose index starts with StrPL plus a dot is reformatted by CheckForDecimal
            ' and summed. The loop stops at the first row outside that prefix, so only an unbroken
            ' block counts.
            For RowNum = Row + 1 To MsfgTBGrid.Rows - 1
                If InStr(1, MsfgTBGrid.get_TextMatrix(RowNum, 11), StrPL & ".", vbTextCompare) = 1 Then
                    'PosCol
                    StrTemp = MsfgTBGrid.get_TextMatrix(RowNum, PosCol)
                    StrTemp = CheckForDecimal(StrTemp, False, "")
                    If Val(StrTemp) <> 0 Then MsfgTBGrid.set_TextMatrix(RowNum, PosCol, StrTemp)
                    'NegCol
                    StrTemp = MsfgTBGrid.get_TextMatrix(RowNum, negCol)
                    StrTemp = CheckForDecimal(StrTemp, False, "")
                    If Val(StrTemp) <> 0 Then MsfgTBGrid.set_TextMatrix(RowNum, negCol, StrTemp)
                    Amt = Amt + Val(Replace(Trim(MsfgTBGrid.get_TextMatrix(RowNum, PosCol)), ",", ""))
                    OppAmt = OppAmt + Val(Replace(Trim(MsfgTBGrid.get_TextMatrix(RowNum, negCol)), ",", ""))
                Else
                    Exit For
                End If
            Next
            ' The net goes in one column and the other is cleared. 500 against 200 puts 300 in
            ' PosCol, 200 against 500 puts 300 in negCol, and equal sums clear both.
            If Amt - OppAmt > 0 Then
                MsfgTBGrid.set_TextMatrix(Row, PosCol, CheckForDecimal(Amt - OppAmt, False, ""))
                MsfgTBGrid.set_TextMatrix(Row, negCol, "")
            ElseIf OppAmt - Amt > 0 Then
                MsfgTBGrid.set_TextMatrix(Row, negCol, CheckForDecimal(OppAmt - Amt, False, ""))
                MsfgTBGrid.set_TextMatrix(Row, PosCol, "")
            Else
                MsfgTBGrid.set_TextMatrix(Row, negCol, "")
                MsfgTBGrid.set_TextMatrix(Row, PosCol, "")
            End If
            ' The nature of the head row is refreshed only for the current year.
            If Not PrevYrFlag Then find_nature(MsfgTBGrid.get_TextMatrix(Row, 20), Row, MsfgTBGrid)
        Else
            ' With no rows under the head, only its own two cells are reformatted. If no head was
            ' found, Row stays 0 and nothing is written.
            If Row >= 8 Then
                StrTemp = MsfgTBGrid.get_TextMatrix(Row, PosCol)
                StrTemp = CheckForDecimal(StrTemp, False, "")
                MsfgTBGrid.set_TextMatrix(Row, PosCol, StrTemp)
                'NegCol
                StrTemp = MsfgTBGrid.get_TextMatrix(Row, negCol)
                StrTemp = CheckForDecimal(StrTemp, False, "")
                MsfgTBGrid.set_TextMatrix(Row, negCol, StrTemp)
                If Not PrevYrFlag Then find_nature(MsfgTBGrid.get_TextMatrix(Row, 20), Row, MsfgTBGrid)
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "PLgrpTotal", False, True)
    End Sub
End Class
