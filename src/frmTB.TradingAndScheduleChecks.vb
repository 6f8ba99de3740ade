' Decides whether the trading and manufacturing sections of the profit and loss layout apply, and
' trims the MsfgPL layout rows to match. CheckForTrading reads stock, sales, purchase and expense
' rows in MSFgTrialBalAdj and the saved OptGrdTradingPL setting. When that setting is blank it may
' prompt the user and store the answer. It then removes MsfgPL rows tagged for the other case and
' relabels split stock rows with the plain stock names. IsSchedulesPresent and getHeadingValue are
' small lookups on the schedule grid and the main grid.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	
	Private Sub CheckForTrading(ByVal dsg_Argcol As Byte, ByVal dsg_sectioncol As Byte)
		On Error GoTo ErrHand
        Dim i As Integer
		Dim j, cRow As Integer
		Dim opstk, ClStk As String
		Dim k As String
		Dim opstkstr As String
		Dim refcol As Integer

        Dim Mfclosingfound As Boolean
        Dim tradingFound As Boolean

        ' For years before 2021, manufacturing counts as present only when the manufacturing
        ' expenses row exists and column 8 or 9 holds text; a row with both columns blank is
        ' treated as not found.
        If ay_First_part < 2021 Then
            cRow = SearchGrid_GetRowNum(MSFgTrialBalAdj, 22, sManufacturingExpenses, 8, MSFgTrialBalAdj.Rows - 1)
            If cRow <> -1 Then
                If Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 8)) = "" And Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 9)) = "" Then cRow = -1
            End If
            If cRow <> -1 Then
                Mfclosingfound = True
            End If

            If Mfclosingfound = False Then
                ' When there is no manufacturing closing, each pass pairs a stock row with its
                ' manufacturing counterpart: the first pass handles opening stock, the second
                ' closing stock.
                For j = 1 To 2
                    If j = 1 Then
                        opstk = sOpStkresName
                        ClStk = sOpStkManuACresName
                    Else
                        opstk = sClStkResName
                        ClStk = sClStkManuACResName
                    End If

                    cRow = SearchGrid_GetRowNum(MSFgTrialBalAdj, 22, opstk, 8, MSFgTrialBalAdj.Rows - 1)
                    k = SearchGrid_GetRowNum(MSFgTrialBalAdj, 22, ClStk, 8, MSFgTrialBalAdj.Rows - 1)

                    If cRow <> -1 And k <> -1 Then
                        ' Rows directly after k whose column 11 starts with k's column-11 text
                        ' plus a dot, such as "5.1" and "5.2" under "5", are its sub-rows. The
                        ' scan stops at the first row that does not match, so refcol ends on the
                        ' last sub-row in that unbroken run.
                        opstkstr = Trim(MSFgTrialBalAdj.get_TextMatrix(k, 11)) & "."
                        refcol = -1
                        For i = k + 1 To MSFgTrialBalAdj.Rows - 1
                            If VB.Left(Trim(MSFgTrialBalAdj.get_TextMatrix(i, 11)), Len(opstkstr)) = opstkstr Then
                                refcol = i
                            Else
                                Exit For
                            End If
                        Next i
                        If refcol <> -1 Then
                            ' Runs refcol minus k times, each time pasting the row at refcol under
                            ' cRow with ShiftIndex set to that row's column-11 text. For example,
                            ' k = 10 and refcol = 13 gives three pastes.
                            Do Until refcol = k
                                ShiftIndex = MSFgTrialBalAdj.get_TextMatrix(refcol, 11)
                                Call TrailBalPasteRow(refcol, cRow, "", "", False, False, MSFgTrialBalAdj)
                                ShiftIndex = "" '' delete used shift index
                                k = k + 1
                            Loop
                        End If
                    End If
                Next j
            End If
        End If

		' A blank saved setting means the choice is inferred. A stock row with values sets trading
		' on without asking or saving. Otherwise the first sales, direct income, purchase or
		' direct expenses row with values triggers a prompt, and the answer is saved as "Yes" or
		' "No".
		If Trim(GetCurSetting(frmmain.MsfgInter.Item(0), OptGrdTradingPL, 0, False, "", False)) = "" Then
			cRow = SearchGrid_GetRowNum(MSFgTrialBalAdj, 22, (sClStkResName), 8, MSFgTrialBalAdj.Rows - 1)
			If cRow <> -1 Then
				If Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 8)) = "" And Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 9)) = "" Then cRow = -1
			End If
			If cRow = -1 Then
				
				cRow = SearchGrid_GetRowNum(MSFgTrialBalAdj, 22, (sOpStkresName), 8, MSFgTrialBalAdj.Rows - 1)
				If cRow <> -1 Then
					If Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 8)) = "" And Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 9)) = "" Then cRow = -1
				End If
			End If

			If cRow <> -1 Then
				tradingFound = True
			Else
				cRow = SearchGrid_GetRowNum(MSFgTrialBalAdj, 22, (sSalesAcResName), 8, MSFgTrialBalAdj.Rows - 1)
				If cRow <> -1 Then
					If Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 8)) = "" And Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 9)) = "" Then cRow = -1
				End If
				If cRow = -1 Then
					cRow = SearchGrid_GetRowNum(MSFgTrialBalAdj, 22, (sDirectIncomeAcResName), 8, MSFgTrialBalAdj.Rows - 1)
					If cRow <> -1 Then
						If Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 8)) = "" And Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 9)) = "" Then cRow = -1
					End If
				End If
				If cRow = -1 Then
					cRow = SearchGrid_GetRowNum(MSFgTrialBalAdj, 22, (sPurchaseAcResName), 8, MSFgTrialBalAdj.Rows - 1)
					If cRow <> -1 Then
						If Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 8)) = "" And Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 9)) = "" Then cRow = -1
					End If
				End If
				If cRow = -1 Then
					cRow = SearchGrid_GetRowNum(MSFgTrialBalAdj, 22, (sDirectExpensesAcResName), 8, MSFgTrialBalAdj.Rows - 1)
					If cRow <> -1 Then
						If Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 8)) = "" And Trim(MSFgTrialBalAdj.get_TextMatrix(cRow, 9)) = "" Then cRow = -1
					End If
				End If
				
				If cRow <> -1 Then
					
					If MsgWelrezo("444", "", "", "") = vbYes Then
						Call GetCurSetting(frmmain.MsfgInter.Item(0), OptGrdTradingPL, 2, True, "Yes", False)
						tradingFound = True
					Else
						Call GetCurSetting(frmmain.MsfgInter.Item(0), OptGrdTradingPL, 2, True, "No", False)
						tradingFound = False
					End If
                Else
					tradingFound = False
				End If
			End If
			
		Else
			' Any saved value other than Yes or No leaves tradingFound at its default of False.
			If UCase(Trim(GetCurSetting(frmmain.MsfgInter.Item(0), OptGrdTradingPL, 0, False, "", False))) = "YES" Then
				tradingFound = True
            ElseIf UCase(Trim(GetCurSetting(frmmain.MsfgInter.Item(0), OptGrdTradingPL, 0, False, "", False))) = "NO" Then
                tradingFound = False
            End If
		End If

		' Walks bottom-up so RemoveItem does not shift rows not yet visited. Rows tagged "Yes" are
		' dropped when there is no trading and rows tagged "No" when there is; untagged rows stay.
		For i = MsfgPL.Rows - 1 To 0 Step -1
			If UCase(Trim(getArgColVal(OptGrdTradingPL, MsfgPL.get_TextMatrix(i, dsg_Argcol)))) = "YES" Then
				If tradingFound = False Then
					MsfgPL.RemoveItem(i)
				End If
			ElseIf UCase(Trim(getArgColVal(OptGrdTradingPL, MsfgPL.get_TextMatrix(i, dsg_Argcol)))) = "NO" Then 
				If tradingFound = True Then
					MsfgPL.RemoveItem(i)
				End If
			End If
		Next 

        If ay_First_part < 2021 Then
            ' Before 2021, layout rows marked for manufacturing are dropped when no manufacturing
            ' closing was found.
            For i = MsfgPL.Rows - 1 To 0 Step -1
                If UCase(Trim(getArgColVal(OptGrdManufacturingPL, MsfgPL.get_TextMatrix(i, dsg_Argcol)))) = "YES" Then
                    If Mfclosingfound = False Then
                        MsfgPL.RemoveItem(i)
                    End If
                End If
            Next
        End If
        ' These searches use column 4 rather than column 22. Manufacturing and trading stock rows
        ' are renamed to the generic opening or closing stock name.
        cRow = SearchGrid_GetRowNum(MSFgTrialBalAdj, 4, (sOpStkManuACresName), 8, MSFgTrialBalAdj.Rows - 1)
		If cRow <> -1 Then
			MSFgTrialBalAdj.set_TextMatrix(cRow, 4, sOpStkresName)
		End If
		cRow = SearchGrid_GetRowNum(MSFgTrialBalAdj, 4, (sOpStkTradACresName), 8, MSFgTrialBalAdj.Rows - 1)
		If cRow <> -1 Then
			MSFgTrialBalAdj.set_TextMatrix(cRow, 4, sOpStkresName)
		End If
		cRow = SearchGrid_GetRowNum(MSFgTrialBalAdj, 4, (sClStkManuACResName), 8, MSFgTrialBalAdj.Rows - 1)
		If cRow <> -1 Then
			MSFgTrialBalAdj.set_TextMatrix(cRow, 4, sClStkResName)
		End If
		cRow = SearchGrid_GetRowNum(MSFgTrialBalAdj, 4, (sClStkTradACResName), 8, MSFgTrialBalAdj.Rows - 1)
		If cRow <> -1 Then
			MSFgTrialBalAdj.set_TextMatrix(cRow, 4, sClStkResName)
		End If
		' Exits here so the handler runs only on error. Any rows already moved or removed stay
		' changed.
		Exit Sub
ErrHand: 
		msglog(Err.Description & VB.Space(10) & "CheckForTrading", False, True)
	End Sub
	
	'Added to check Schedule type division if Bs is opened with Schedule grid
	Private Function IsSchedulesPresent(ByRef typestr As Object) As Boolean
		On Error GoTo ErrHand
		Dim i As Integer
		' Compares the trimmed text in SchTypeCol with typestr, ignoring case, and returns True at
		' the first match. It returns False when nothing matches or an error is logged.
		IsSchedulesPresent = False
		For i = 0 To MsfgSch.Rows - 1
			If UCase(Trim(MsfgSch.get_TextMatrix(i, SchTypeCol))) = UCase(Trim(typestr)) Then
				IsSchedulesPresent = True
				Exit Function
			End If
		Next 
		Exit Function
ErrHand: 
		msglog(Err.Description & VB.Space(10) & "IsSchedulesPresent", False, True)
	End Function
	
	''' <summary>
	''' Prefers the result of the HEADINGVALUE_FORMULA formula. Failing that, it takes row 1, column
	''' 15 of frmmain.msfg1 unless that cell is the manual-TB marker.
	''' </summary>
	Public Function getHeadingValue() As String
		On Error GoTo ErrHand
		Dim HeadVal As String
		getHeadingValue = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("HEADINGVALUE_FORMULA", ""))
		If getHeadingValue = "" Then
			If frmmain.msfg1.get_TextMatrix(1, 15) <> "#MANUALTB$YES|" Then
				HeadVal = frmmain.msfg1.get_TextMatrix(1, 15)
				' Keeps only the text before "<SEPG>", found without regard to case, so
				' "ABC<SEPG>XYZ" becomes "ABC".
				If InStr(1, HeadVal, "<SEPG>", CompareMethod.Text) > 0 Then
					HeadVal = Mid(HeadVal, 1, InStr(1, HeadVal, "<SEPG>", CompareMethod.Text) - 1)
				End If
				getHeadingValue = HeadVal
			End If
		End If
		' An empty result becomes a single space, so callers receive a non-empty string on the
		' normal path.
		If getHeadingValue = "" Then
			getHeadingValue = VB.Space(1)
		End If
		Exit Function
ErrHand: 
		msglog(Err.Description & VB.Space(10) & "getHeadingValue", False, True)
	End Function
End Class
