' Filters and totals rows of trial-balance grids. TrialFigrRound rolls the direct children of a
' dotted index row up into that row, optionally rounding each child, and refreshes the row's look
' when the grid is MSFgTrialBal. The Cr and Dr menu handlers build a small condition grid with
' StringToGrid and hand it to RsltToGrid, which skips blank rows and sends every other row to
' Pass_Valid_Record. That method scores each condition, combines the results through RtrnExistVal
' and hides failing rows by setting their height to zero. Each routine logs errors through msglog
' under its own name instead of raising them, so any work done before the error stays in the grid.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Sums the direct children of the row whose column 11 equals parent_index into column col_num
	''' of that row. Children are the contiguous rows right below it whose index starts with
	''' parent_index followed by a dot.
	''' </summary>
	Private Sub TrialFigrRound(ByRef parent_index As String, ByRef col_num As Integer, ByRef MsfgTBround As AxwingridCAERPV1.Axwingrid, ByRef RoundFlag As Boolean)
		On Error GoTo ErrHandler
		Dim Lentext_indx, Lentext_child, Lentext_pind, lentext_cindx As Integer
		Dim child_index As String
		lentext_pind = Len(parent_index)
		child_index = parent_index
		lentext_cindx = Len(Replace(child_index, ".", ""))
		' Lentext_indx is the dot count of parent_index plus one, which is the dot count a direct
		' child has. For "3.2": 3 - 2 + 1 = 2.
		Lentext_indx = lentext_pind - lentext_cindx + 1
		Dim i, j As Integer
		
		Dim value As String
		Dim TotalValue As Double
		' Scans bottom-up and handles only the first match found (see the Exit For after the
		' total), so if an index appears twice the lowest row is the one totalled.
		For i = MsfgTBround.Rows - 1 To 0 Step -1
			TotalValue = 0
			If Trim(parent_index) = Trim(MsfgTBround.TextMatrix(i, 11)) Then
				For j = i + 1 To MsfgTBround.Rows - 1
					' Difference rows and index "9.4" are skipped without ending the scan, so they
					' neither add to the total nor close the child block.
					If UCase(Trim(MsfgTBround.TextMatrix(j, 4))) <> "DIFFERENCE IN TRIAL BALANCE" And Trim(MsfgTBround.TextMatrix(j, 11)) <> "9.4" Then
						child_index = parent_index & "."
						' The first row that does not begin with the prefix ends the child block:
						' with parent "3.2", a row "3.3" fails "3.2." and stops the loop.
						If Strings.Left(MsfgTBround.TextMatrix(j, 11), Len(child_index)) = child_index Then
							lentext_pind = Len(MsfgTBround.TextMatrix(j, 11))
							child_index = MsfgTBround.TextMatrix(j, 11)
							lentext_cindx = Len(Replace(child_index, ".", ""))
							Lentext_child = lentext_pind - lentext_cindx
							If Lentext_indx = Lentext_child Then
								value = Replace(MsfgTBround.TextMatrix(j, col_num), ",", "")
								' Commas are stripped first because Val stops at them ("1,234"
								' would read as 1). Children are made absolute before summing, so
								' the total adds magnitudes: -40 and 60 give 100.
								value = Math.Abs(Val(value))
								If RoundFlag Then
									' Rounds half up on the non-negative value: 12.5 gives 13,
									' 12.49 gives 12. The rounded figure is written back to the
									' child, so the parent total is the sum of rounded children.
									value = Int(Val(value) + 0.5)
								End If
								TotalValue = TotalValue + Val(value)
								If Val(value) <> 0 Then
									' A zero child is blanked rather than shown as 0; the parent
									' row below follows the same rule.
									MsfgTBround.TextMatrix(j, col_num) = CheckForDecimal(value, False, "")
								Else
									MsfgTBround.TextMatrix(j, col_num) = ""
								End If
							ElseIf Lentext_indx > Lentext_child Then 
								Exit For
							End If
						Else
							Exit For
						End If
					End If
				Next 
				If TotalValue <> 0 Then
					value = CStr(TotalValue)
					MsfgTBround.TextMatrix(i, col_num) = CheckForDecimal(value, False, "")
					' Only the main trial balance grid has its nature (from column 20) and row
					' formatting refreshed; other grids just receive the figure.
					If UCase(getGridname(MsfgTBround)) = UCase("MSFgTrialBal") Then
						find_nature(MsfgTBround.TextMatrix(i, 20), i, MsfgTBround)
						trailbal_appearence(i, False)
					End If
				Else
					MsfgTBround.TextMatrix(i, col_num) = ""
					If UCase(getGridname(MsfgTBround)) = UCase("MSFgTrialBal") Then
						find_nature(MsfgTBround.TextMatrix(i, 20), i, MsfgTBround)
						trailbal_appearence(i, False)
					End If
				End If
				Exit For
			End If
		Next 
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "TrialFigrRound", False, True)
	End Sub
	''' <summary>
	''' Returns column namecol of the first msfgmainsdf row whose reservedname_col matches
	''' reservedName, compared trimmed and case-insensitive. The result is set to "" before error
	''' handling starts, so a miss or an error both return "".
	''' </summary>
	Private Function talyCurName(ByRef reservedName As String, ByRef reservedname_col As Integer, ByRef namecol As Integer) As String
		Dim i As Integer
		talyCurName = ""
		On Error GoTo ErrHandler
		For i = 0 To msfgmainsdf.Rows - 1
			If UCase(Trim(msfgmainsdf.TextMatrix(i, reservedname_col))) = UCase(Trim(reservedName)) Then
				talyCurName = msfgmainsdf.TextMatrix(i, namecol)
				Exit Function
			End If
		Next 
		Exit Function
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "talyCurName", False, True)
	End Function
	''' <summary>
	''' Builds a condition set on column 9 (Cr), column 18 (Group) and column 11 (Index) and lets
	''' RsltToGrid hide the trial balance rows that do not satisfy it.
	''' </summary>
	Private Sub mnuCr_Click()
		On Error GoTo ErrHandler
        Dim MSFgTBhide As New winhidegrid
        MSFgTBhide.Rows = 0
        Dim rowcount As Integer
		' "#" separates rows and "/" separates fields; the first row is the header that names the
		' condition grid's columns. Each later row gives conjunction, label, operator, value,
		' source column number and data type (N numeric, A text).
		StringToGrid(MSFgTBhide, "conjunction/colname/condition/value/colnum/datatype/Exist#(/Cr/GREATER THAN/0/" & CStr(9) & "/N#OR/Group/EQUALS/H/" & CStr(18) & "/A#OR/Index/EQUALS/" & CStr(8) & "/" & CStr(11) & "/A", "<", "#", "/", False)
		rowcount = FindTotalRowInTB(MSFgTrialBal)
		' Rows 8 up to the total row are evaluated, so the header block and the total row keep
		' their heights. filterByHideRow True means failing rows are only hidden, never removed.
		RsltToGrid("", "", MSFgTrialBal, MSFgTBhide, 7, True, rowcount)
		MSFgTrialBal.Row = 0
        SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
		MSFgTBhide = Nothing
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "mnuCr_Click", False, True)
	End Sub
	''' <summary>
	''' Same flow as mnuCr_Click, but the numeric test is on column 8 (Dr) instead of column 9.
	''' </summary>
	Private Sub mnuDr_Click()
		On Error GoTo ErrHandler
        Dim MSFgTBhide As New winhidegrid
        MSFgTBhide.Rows = 0
        Dim rowcount As Integer
		StringToGrid(MSFgTBhide, "conjunction/colname/condition/value/colnum/datatype/Exist#(/Dr/GREATER THAN/0/" & CStr(8) & "/N#OR/Group/EQUALS/H/" & CStr(18) & "/A#OR/Index/EQUALS/" & CStr(8) & "/" & CStr(11) & "/A", "<", "#", "/", False)
		rowcount = FindTotalRowInTB(MSFgTrialBal)
		RsltToGrid("", "", MSFgTrialBal, MSFgTBhide, 7, True, rowcount)
		MSFgTrialBal.Row = 0
        SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
		MSFgTBhide = Nothing
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "mnuDr_Click", False, True)
	End Sub
    ''' <summary>
    ''' Evaluates rows headrow + 1 through EndRow against msfgcondn; an EndRow of -1 means the last
    ''' row of the grid.
    ''' </summary>
    Public Sub RsltToGrid(ByVal condns As String, ByVal reqrdcols As String, ByVal MsfgSource As AxwingridCAERPV1.Axwingrid, ByVal msfgcondn As AxwingridCAERPV1.Axwingrid, ByVal headrow As Integer, ByVal filterByHideRow As Boolean, Optional ByVal EndRow As Integer = -1)
        Dim SourceRow As Integer, SourceCol As Integer
        Dim rowvalid As Boolean
        On Error GoTo ErrHandler
        If EndRow = -1 Then
            EndRow = MsfgSource.Rows - 1
        End If
        For SourceRow = headrow + 1 To EndRow
            rowvalid = False
            ' A row whose every cell is empty is left untouched, keeping whatever height it
            ' already had.
            For SourceCol = 0 To MsfgSource.Cols - 1
                If MsfgSource.TextMatrix(SourceRow, SourceCol) <> "" Then
                    rowvalid = True
                    Exit For
                End If
            Next SourceCol
            If rowvalid Then
                Pass_Valid_Record(MsfgSource, msfgcondn, reqrdcols, SourceRow, filterByHideRow)
            End If
        Next SourceRow
        ' When not just filtering, hidden rows are deleted. Going bottom-up keeps RemoveItem from
        ' shifting rows not yet checked. This pass covers the whole grid down to headrow, not only
        ' the evaluated range.
        If filterByHideRow = False Then 'Remove rows from grid that's row height is zero 
            For SourceRow = MsfgSource.Rows - 1 To headrow Step -1
                If MsfgSource.RowHeight(SourceRow) = 0 Then
                    MsfgSource.RemoveItem(SourceRow)
                End If
            Next
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "RsltToGrid", False, True)
    End Sub

    ''' <summary>
    ''' Writes each condition's result into its Exist cell, joins conjunctions and results into one
    ''' expression for RtrnExistVal, then sets the row height: 0 when the result is false or the
    ''' row's Hide argument is YES, otherwise rowheight.
    ''' </summary>
    Public Sub Pass_Valid_Record(ByVal MsfgSource As AxwingridCAERPV1.Axwingrid, ByVal msfgcondn As AxwingridCAERPV1.Axwingrid,
            ByVal reqrdcols As String, ByVal SourceRow As Integer, ByVal filterByHideRow As Boolean)

        Dim Source, Cond, opt, Exist, DataType, appkey As String, SourceCol, CondnRow As Integer
        On Error GoTo ErrHandler
        appkey = ""
        ' Evaluates condition rows from 1 through the second-to-last; row 0 is the header. A
        ' negative colnum leaves that row at FalseVal.
        For CondnRow = 1 To msfgcondn.Rows - 2
            Exist = FalseVal
            SourceCol = CInt(Val(msfgcondn.TextMatrix(CondnRow, ModProcessFormula.getcolnum("colnum", msfgcondn, 0, "", False))))
            If SourceCol >= 0 Then
                Source = UCase(Trim(MsfgSource.TextMatrix(SourceRow, SourceCol)))
                opt = msfgcondn.TextMatrix(CondnRow, ModProcessFormula.getcolnum("condition", msfgcondn, 0, "", False))
                DataType = msfgcondn.TextMatrix(CondnRow, ModProcessFormula.getcolnum("datatype", msfgcondn, 0, "", False))
                Cond = UCase(Trim(msfgcondn.TextMatrix(CondnRow, ModProcessFormula.getcolnum("value", msfgcondn, 0, "", False))))

                ' An operator or data type not listed here leaves the result at FalseVal. The
                ' CONTAINS and BEGINS/ENDS WITH operators ignore the data type and always compare
                ' text.
                Select Case UCase(opt)
                    Case "EQUALS"
                        Select Case DataType
                            ' Text tests compare upper-cased strings character by character, so
                            ' under LESS THAN the value "10" counts as less than "9".
                            Case "A"
                                If UCase(Trim(Source)) = Cond Then Exist = TrueVal
                            Case "N"
                                ' Val reads a leading number and stops at the first character it
                                ' cannot read, so "12abc" counts as 12 and an empty cell counts as
                                ' 0.
                                If Val(Source) = Val(Cond) Then Exist = TrueVal
                            Case "D"
                                ' When the converted source is "", every date test fails except
                                ' DOES NOT EQUAL, which passes.
                                Source = datevalidity(Trim(Source), 0, 0)
                                Cond = datevalidity(Cond, 0, 0)
                                If Source <> "" AndAlso CDate(Source) = CDate(Cond) Then Exist = TrueVal
                        End Select
                    Case "DOES NOT EQUAL"
                        Select Case DataType
                            Case "A"
                                If UCase(Trim(Source)) <> Cond Then Exist = TrueVal
                            Case "N"
                                If Not (Val(Source) = Val(Cond)) Then
                                    Exist = TrueVal
                                End If
                            Case "D"
                                Source = datevalidity(Trim(Source), 0, 0)
                                Cond = datevalidity(Cond, 0, 0)
                                If Source = "" OrElse CDate(Source) <> CDate(Cond) Then Exist = TrueVal
                        End Select
                    Case "CONTAINS"
                        ' With an empty condition value InStr returns 1, so CONTAINS passes and
                        ' DOES NOT CONTAIN fails for every row.
                        If InStr(1, Source, Cond, CompareMethod.Text) > 0 Then Exist = TrueVal
                    Case "DOES NOT CONTAIN"
                        If InStr(1, Source, Cond, CompareMethod.Text) = 0 Then Exist = TrueVal
                    Case "BEGINS WITH"
                        If Mid(UCase(Trim(Source)), 1, Len(Cond)) = Cond Then Exist = TrueVal
                    Case "ENDS WITH"
                        If Strings.Right(UCase(Trim(Source)), Len(Cond)) = Cond Then Exist = TrueVal
                    Case "DOES NOT BEGIN WITH"
                        If Mid(UCase(Trim(Source)), 1, Len(Cond)) <> Cond Then Exist = TrueVal
                    Case "LESS THAN OR EQUAL TO"
                        Select Case DataType
                            Case "A"
                                If UCase(Trim(Source)) <= Cond Then Exist = TrueVal
                            Case "N"
                                If Val(Source) <= Val(Cond) Then Exist = TrueVal
                            Case "D"
                                Source = datevalidity(Trim(Source), 0, 0)
                                Cond = datevalidity(Cond, 0, 0)
                                If Source <> "" AndAlso CDate(Source) <= CDate(Cond) Then Exist = TrueVal
                        End Select
                    Case "GREATER THAN OR EQUAL TO"
                        Select Case DataType
                            Case "A"
                                If UCase(Trim(Source)) >= Cond Then Exist = TrueVal
                            Case "N"
                                If Val(Source) >= Val(Cond) Then Exist = TrueVal
                            Case "D"
                                Source = datevalidity(Trim(Source), 0, 0)
                                Cond = datevalidity(Cond, 0, 0)
                                If Source <> "" AndAlso CDate(Source) >= CDate(Cond) Then Exist = TrueVal
                        End Select
                    Case "GREATER THAN"
                        Select Case DataType
                            Case "A"
                                If UCase(Trim(Source)) > Cond Then Exist = TrueVal
                            Case "N"
                                If Val(Source) > Val(Cond) Then Exist = TrueVal
                            Case "D"
                                Source = datevalidity(Trim(Source), 0, 0)
                                Cond = datevalidity(Cond, 0, 0)
                                If Source <> "" AndAlso CDate(Source) > CDate(Cond) Then Exist = TrueVal
                        End Select
                    Case "LESS THAN"
                        Select Case DataType
                            Case "A"
                                If UCase(Trim(Source)) < Cond Then Exist = TrueVal
                            Case "N"
                                If Val(Source) < Val(Cond) Then Exist = TrueVal
                            Case "D"
                                Source = datevalidity(Trim(Source), 0, 0)
                                Cond = datevalidity(Cond, 0, 0)
                                If Source <> "" AndAlso CDate(Source) < CDate(Cond) Then Exist = TrueVal
                        End Select
                End Select
            End If
            msfgcondn.TextMatrix(CondnRow, ModProcessFormula.getcolnum("Exist", msfgcondn, 0, "", False)) = Exist
        Next CondnRow
        ' A blank first conjunction is set to "(", so the expression always opens with a bracket.
        If msfgcondn.TextMatrix(1, ModProcessFormula.getcolnum("conjunction", msfgcondn, 0, "", False)) = "" Then
            msfgcondn.TextMatrix(1, ModProcessFormula.getcolnum("conjunction", msfgcondn, 0, "", False)) = "("
        End If
        For CondnRow = 1 To msfgcondn.Rows - 1
            ' Concatenates every row from 1 to the last as conjunction then stored result, e.g.
            ' "(" & r1 & "OR" & r2 & "OR" & r3, before "))" is appended.
            appkey = appkey & msfgcondn.TextMatrix(CondnRow, ModProcessFormula.getcolnum("conjunction", msfgcondn, 0, "", False)) & msfgcondn.TextMatrix(CondnRow, ModProcessFormula.getcolnum("Exist", msfgcondn, 0, "", False))
        Next CondnRow
        appkey = appkey & "))"
        Exist = RtrnExistVal(appkey)
        If Exist = FalseVal Then
            MsfgSource.RowHeight(SourceRow) = 0
        Else
            ' Column 21 holds arguments read through getArgColVal; a Hide value of YES hides the
            ' row even when it passes the conditions.
            If Trim(UCase(ModProcessFormula.getArgColVal("Hide", MsfgSource.TextMatrix(SourceRow, 21)))) = "YES" Then 'If hd flag is yes the n row ht of msfg is zero 
                MsfgSource.RowHeight(CInt(SourceRow)) = 0
            Else
                MsfgSource.RowHeight(CInt(SourceRow)) = rowheight
            End If
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "Pass_Valid_Record", False, True)
    End Sub
End Class
