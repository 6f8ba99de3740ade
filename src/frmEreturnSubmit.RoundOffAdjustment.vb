Option Strict Off
Option Explicit On
Partial Friend Class frmEreturnSubmit
	Inherits System.Windows.Forms.Form

    Private Const MsfgRoundoffcols_Adjust As String = "MsfgRoundoffcols_"

    Private Sub AdjustRoundOffdiffer(ByRef msfgtemp As AxwingridCAERPV1.Axwingrid, ByRef msfgtempForm26as As AxwingridCAERPV1.Axwingrid, ByVal Adjust As String, ByVal AdjustValue As Integer, ByVal sortcol As Integer, ByVal StartRow As Integer, ByVal EndRow As Integer)
        'Desc: Adjust the diff column in whichever row so as to have diff column value 0(increment or decrement the column value, as required)
        'Param: msfgtemp - temporary grid
        '       Adjust - Increment/Decrement diffcolumn
        '       AdjustValue - Like Add plus 1 or minus 1 depending upon Adjust
        '       sortcol - the diff column(value) of this has to be adjusted
        '       StartRow - First row
        '       EndRow - Last row
        'Return: None
        'Created: 9-9-2009
        On Error GoTo PROC_ERR
        Dim Adj As Integer
        Dim i As Integer, sortNumber As Integer
        Dim diffvalue As Double
        Dim strffValue As Integer, EndRowFirst As Integer
        Dim j As Integer, k As Integer, UD As Integer
        Dim k1 As Integer

        If StartRow = EndRow Then 'only one row is there

            ' Adjust is compared with case and spaces ignored. Any other text leaves the value
            ' unchanged, but the diff is still recomputed.
            If (Trim(UCase(Adjust)) = "INC") Then
                msfgtemp.set_TextMatrix(StartRow, sortcol - 1, Val(msfgtemp.get_TextMatrix(StartRow, sortcol - 1)) + AdjustValue)
            ElseIf (Trim(UCase(Adjust)) = "DEC") Then
                msfgtemp.set_TextMatrix(StartRow, sortcol - 1, Val(msfgtemp.get_TextMatrix(StartRow, sortcol - 1)) - AdjustValue)
            End If
            diffvalue = subtract_twoDigitDecimal_double(Val(msfgtemp.get_TextMatrix(StartRow, sortcol - 2)), Val(msfgtemp.get_TextMatrix(StartRow, sortcol - 1)))
            msfgtemp.set_TextMatrix(StartRow, sortcol, CStr(diffvalue))

            ' With one row there is nothing to choose between, so the value and diff are copied
            ' into every later triple and into columns 2 and 3. The quarters then end consistent
            ' without recursing.
            If (sortcol <> 3) Then
                For j = sortcol + 3 To msfgtemp.Cols - 1 Step 3 'Replace susbsequent column values
                    msfgtemp.set_TextMatrix(StartRow, j - 1, msfgtemp.get_TextMatrix(StartRow, sortcol - 1))
                    msfgtemp.set_TextMatrix(StartRow, j, msfgtemp.get_TextMatrix(StartRow, sortcol))
                Next j
                msfgtemp.set_TextMatrix(StartRow, 2, msfgtemp.get_TextMatrix(StartRow, sortcol - 1))
                msfgtemp.set_TextMatrix(StartRow, 3, msfgtemp.get_TextMatrix(StartRow, sortcol))
            End If

            strffValue = Val(msfgtemp.get_TextMatrix(StartRow, 0))
            ' Column 0 holds the row number in the Form 26AS grid, and header cell (0,1) holds the
            ' target column there. Both must be numeric, or the error handler logs the failure and
            ' the sub exits.
            msfgtempForm26as.set_TextMatrix(strffValue, msfgtemp.get_TextMatrix(0, 1), msfgtemp.get_TextMatrix(StartRow, sortcol - 1))
        Else

            If (Trim(UCase(Adjust)) = "INC") Then
                UD = 4 'sort in ascending
            ElseIf (Trim(UCase(Adjust)) = "DEC") Then
                UD = 3 'sort in descending
            End If
            ' Each pass moves exactly one unit. For example, AdjustValue 3 gives three passes, so
            ' three different top rows may each take one unit instead of one row taking all three.
            For Adj = 1 To AdjustValue
                msfgtemp.Col = sortcol
                msfgtemp.Row = StartRow
                msfgtemp.RowSel = EndRow
                msfgtemp.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringDescending 'sort the diff column by decreasing order to find the positive maximum, so we can adjust(increment/decrement the DR/CR column(or row/col) based upon the sign of the diff value, depends upon the INC or DEC parameter)

                ' Rows with a blank diff are left out of the second sort, so the unit always goes
                ' to a row that has a computed difference.
                EndRowFirst = EndRow
                For i = StartRow To EndRow
                    If Trim(msfgtemp.get_TextMatrix(i, sortcol)) = "" Then
                        EndRowFirst = i - 1
                        Exit For
                    End If
                Next i

                ' When only the first row has a diff, the second sort is skipped and that row
                ' takes the unit.
                If Not StartRow = EndRowFirst Then
                    msfgtemp.RowSel = EndRowFirst
                    msfgtemp.Sort = UD
                End If

                sortNumber = msfgtemp.get_TextMatrix(StartRow, 0)
                If (Trim(UCase(Adjust)) = "INC") Then
                    msfgtemp.set_TextMatrix(StartRow, sortcol - 1, Val(msfgtemp.get_TextMatrix(StartRow, sortcol - 1)) + 1)
                ElseIf (Trim(UCase(Adjust)) = "DEC") Then
                    msfgtemp.set_TextMatrix(StartRow, sortcol - 1, Val(msfgtemp.get_TextMatrix(StartRow, sortcol - 1)) - 1)
                End If
                diffvalue = subtract_twoDigitDecimal_double(Val(msfgtemp.get_TextMatrix(StartRow, sortcol - 2)), Val(msfgtemp.get_TextMatrix(StartRow, sortcol - 1)))
                msfgtemp.set_TextMatrix(StartRow, sortcol, CStr(diffvalue))

                ' Only column 3 holds the final figure written back. Later triples pass their
                ' change on through the recursion below.
                If sortcol = 3 Then
                    msfgtempForm26as.set_TextMatrix(sortNumber, msfgtemp.get_TextMatrix(0, 1), msfgtemp.get_TextMatrix(StartRow, 2))
                End If

                msfgtemp.Col = 0
                msfgtemp.Row = StartRow
                msfgtemp.RowSel = EndRow
                ' After this re-sort the rows are back in sequence-number order, so the block
                ' search below works on row positions rather than on the diff order.
                msfgtemp.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending 'decreasing order of sortnumber. Decreasing order is used as we can find the Two roundoff rows considered for adjusting diff(respectively -1 and +1 of the diff value are present at the top). In increasing order, this wont happpen

                If sortcol <> 3 Then
                    'recalculate each row whether it is adjusted or not and its diff value is 0..if so skip the row, since it need not be adjusted...
                    For j = 1 To msfgtemp.Rows - 1
                        ' This finds the row just adjusted, now at row k after the re-sort by
                        ' column 0. The scan below widens the range upward over the rows with a
                        ' blank diff in this column, so the next triple is balanced over only that
                        ' block and row k.
                        If sortNumber = msfgtemp.get_TextMatrix(j, 0) Then
                            k = j
                            Exit For
                        End If
                    Next j

                    k1 = StartRow
                    For j = k - 1 To 1 Step -1
                        If msfgtemp.get_TextMatrix(j, sortcol) <> "" Then
                            k1 = j + 1
                            Exit For
                        End If
                    Next j

                    If sortcol = msfgtemp.Cols - 1 Then
                        ' From the last triple the chain wraps to column 3, and the column-3 call
                        ' writes to the Form 26AS grid and does not recurse. So each unit passes
                        ' once through every later quarter triple before it lands in the result.
                        AdjustRoundOffdiffer(msfgtemp, msfgtempForm26as, Adjust, 1, 3, k1, k) 'again adjust for the adjusted amount
                    Else
                        AdjustRoundOffdiffer(msfgtemp, msfgtempForm26as, Adjust, 1, sortcol + 3, k1, k)
                    End If

                End If
            Next Adj
        End If

        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "FrmEret_AdjustRoundOffdiffer", False, True)
    End Sub
    Public Function Set_DOB_usernameOfCurPAN(ByVal PANStr1 As String) As String
        'Desc: Set the DOB username varaiable with DOB value for PANStr1
        'Param: PANStr1- PAN

        Set_DOB_usernameOfCurPAN = ""
        On Error GoTo ProcError
        DOB_username = ""
        Dim curRow As Integer

        ' PANs are matched with case and spaces ignored. The formula is used only when PANStr1 is
        ' the PAN shown on the main form.
        If UCase(Replace(frmmain.txtname(6).Text, " ", "")) = UCase(Replace(Trim(PANStr1), " ", "")) Then
            'Taking the DOB using MIS formula only if the current person is an Employee(and not consultant). Else we can directly use Get DOB function. Because MIS formula may not exist fot other person's DOB 
            curRow = frow
            ' frow is set to 0 so the formula reads row 0 of the main grid. It is restored right
            ' after.
            frow = 0
            DOB_username = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("DOBFormula", ""))
            frow = curRow
        End If

        If (Trim(DOB_username) = "") Then DOB_username = get_set_MIS_Data(PANStr1, "", False, "", "")

        If (Trim(DOB_username) <> "") Then
            ' The result is always returned as DD/MM/YYYY. An empty string is returned when
            ' neither source gives a date.
            DOB_username = get_required_format(DOB_username & ",DD\/MM\/YYYY)")
            Set_DOB_usernameOfCurPAN = DOB_username
        End If
        ' The shared variable is cleared so that the date of one PAN does not carry over to the
        ' next call.
        DOB_username = ""
        Exit Function
ProcError:
        msglog(Err.Description & Space(10) & "FrmEret_Set_DOB_usernameOfCurPAN", False, True)

    End Function
    Private Sub RoundoffValues_QuarterWise(ByRef msfgtempForm26as As AxwingridCAERPV1.Axwingrid, ByVal Gridstartrow As Integer, ByVal StartRow As Integer, ByVal EndRow As Integer, ByRef SortingOrder As String, ByRef RoundoffCols() As Integer, ByVal SlnoCol As Integer)
        'Desc: Round off  for each category of transactions
        'Created on: 2nd Sept 2009
        'Modified on:  11th Sept,2009
        'Param: msfgtempForm26as - temporary grid
        '       Gridstartrow- First Header row
        '       StartRow - first row
        '       EndRow - last row
        '       SortingOrder # separated by all the group columns (indexes)
        '       RoundoffCols - array containing the columns list(index) of UD,UR,diff (Ex: 4,5,6,20,21,22)
        '       SlnoCol - Slno column of temp grid
        On Error GoTo PROC_ERR
        ' The two extra columns exist only while the categories are rounded, and the count is
        ' reduced again before returning.
        msfgtempForm26as.Cols = msfgtempForm26as.Cols + 2
        Dim samecategory As Boolean
        Dim SortColNumber() As String
        Dim SortColNum_UBound As Integer
        Dim i As Integer, j As Integer, Cou_outside As Integer

        SortColNumber = Split(SortingOrder, "#")
        ' An empty SortingOrder gives an upper bound of -1, so no row is split off and the whole
        ' range is rounded as a single category.
        If SortingOrder = "" Then
            SortColNum_UBound = -1
        Else
            SortColNum_UBound = UBound(SortColNumber)
        End If

        Dim StartofEachCategory As Integer, EndofEachCategory As Integer

        StartofEachCategory = StartRow
        For i = StartRow To EndRow
            samecategory = False
            For j = i + 1 To EndRow
                For Cou_outside = LBound(SortColNumber) To SortColNum_UBound
                    'Round off for each category of rows
                    If (msfgtempForm26as.get_TextMatrix(j, SortColNumber(Cou_outside)) <> msfgtempForm26as.get_TextMatrix(i, SortColNumber(Cou_outside))) Then
                        samecategory = True
                        ' Setting i here makes the outer loop resume at j, the first row of the
                        ' next category. This assumes the rows are already grouped by the sort
                        ' columns.
                        i = j - 1
                        ' Cou_outside is the first group column that changed, so the rounding
                        ' starts from that column.
                        Call Roundoff_Eachcategory(msfgtempForm26as, Gridstartrow, StartofEachCategory, i, RoundoffCols, SortColNumber, Cou_outside, SlnoCol, SortColNum_UBound)
                        StartofEachCategory = j
                        Exit For
                    End If
                Next
                If samecategory = True Then
                    Exit For
                End If
            Next j
        Next i
        Call Roundoff_Eachcategory(msfgtempForm26as, Gridstartrow, StartofEachCategory, EndRow, RoundoffCols, SortColNumber, LBound(SortColNumber), SlnoCol, SortColNum_UBound)
        msfgtempForm26as.Cols = msfgtempForm26as.Cols - 2

        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "FrmEret_RoundoffValues_QuarterWise", False, True)
    End Sub
    Private Sub Roundoff_Eachcategory(ByRef msfgtempform26 As AxwingridCAERPV1.Axwingrid, ByRef HeaderRow As Integer, ByRef RoundoffStartRow As Integer, ByRef EndRow As Integer, ByRef RoundoffCols() As Integer, ByRef SortColNum() As String, ByRef StartSortcol As Integer, ByVal SlnoCol As Integer, ByVal SortColNum_UBound As Integer)
        'Desc: Round off for each category
        'Param: msfgtempForm26as- temporary Form26 as grid
        '       HeaderRow - First header row
        '       RoundoffStartRow - First Row to be rounded off
        '       EndRow - Last row
        '       RoundoffCols - Array containing the union of UD,UR, diff columns list(index)
        '       SortColNum - Array containing the Group columns list(Index) 
        '       StartSortcol - No: of Group columns
        '       SlnoCol - Slno column of temp grid

        On Error GoTo PROC_ERR
        Dim amount As String, AmtAcrossQuarter As String
        Dim Counter4 As Integer, Counter5 As Integer, Cou_outside As Integer
        Dim RowCount As Integer
        Dim diffVal As String
        Dim Lastsort_Row As Integer
        Dim z1 As Integer, Z2 As Integer, Col_Qtr As Integer
        Dim samecategory As Boolean
        Dim QtrColumn As Integer

        For Cou_outside = LBound(RoundoffCols) To UBound(RoundoffCols)
            'Add two columns  '_UR','_UD' for each column in RoundoffCols array using the AddBeforeAndAfterroundedoff function
            'Add two columns next to the original 'RoundoffCols(Cou_outside)' column
            Call roundOffForm26AS(msfgtempform26, RoundoffStartRow - 1, EndRow, SlnoCol, RoundoffCols(Cou_outside), True, CType(frmmain.Controls(MsfgRoundoffcols_Adjust & Cou_outside), AxwingridCAERPV1.Axwingrid))
        Next Cou_outside


        ' The value -1 makes sure the first group column always takes the search branch below.
        Lastsort_Row = -1
        For Counter4 = StartSortcol To SortColNum_UBound 'to UBound(SortColNum)
            RowCount = HeaderRow + 1 ' + 1 to avoid the Slno column field in the grid
            'find other column position for '_UD','_UR' columns to start the round off
            QtrColumn = (Counter4 * 3) + 4 'to calculate the first Amount to be rounded(comparing the first row quarter with others)for all the 4 quarters across columns

            ' The previous group column changed at this category's first row. The quarter triple
            ' is therefore carried forward unchanged from the previous column position in the last
            ' row of each helper grid.
            If Lastsort_Row = RoundoffStartRow Then 'done to reduce the comparison in loop.... 2nd sort column first quarter amount is compared with the 1st sort column first quarter amount for round off checking...so on
                'compare all the Quarter amount in that sort over row.....
                For Col_Qtr = LBound(RoundoffCols) To UBound(RoundoffCols) 'to cover all the column '_UD','_UR' in the group.
                    z1 = CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & Col_Qtr)).rows - 1
                    amount = CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & Col_Qtr)).get_TextMatrix(z1, QtrColumn - 3)
                    AmtAcrossQuarter = CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & Col_Qtr)).get_TextMatrix(z1, QtrColumn - 2)
                    diffVal = CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & Col_Qtr)).get_TextMatrix(z1, QtrColumn - 1)

                    CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & Col_Qtr)).set_TextMatrix(z1, QtrColumn, amount)
                    CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & Col_Qtr)).set_TextMatrix(z1, QtrColumn + 1, AmtAcrossQuarter)
                    CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & Col_Qtr)).set_TextMatrix(z1, QtrColumn + 2, diffVal)

                Next Col_Qtr
            Else
                'Later Sort columns need rounding off check with previous sort column as same seq no grid rows
                'Or in general later sort columns from second sort column need round off check with previous sort column (for same seq no grid rows) and the same sort column (for previous grid rows)
                'Another condition - even though different sort columns.. the group doesn't change(Ex: currently 2nd sort column but group(first)(could be third) still unchanged). So there is no need to check roundoff as we stay in the same group

                'Condition based on prvious sort column end row (as same group and same seq no) for change
                samecategory = False 'intialise its value (which lies inside the second loop AND used in the INNER most loop.. But value should be set for every sort column loop)

                ' This searches upward for the nearest earlier row that differs in this or any
                ' earlier group column. If none is found, RowCount stays at HeaderRow + 1.
                For Z2 = RoundoffStartRow - 1 To HeaderRow + 1 Step -1 ' +1 is done to avoid 0 row(Top irrelevant row) in the grid
                    'Condition for identifying the one particular transaction row at the middle of overall table row.. (to change the Last quarter amount(before the change)) of a same sl.no.(i.e. seq.no )
                    'Condition based on current sort column and all further ahead sort column for change
                    'Both conditions are to change the quarter only once for the same seq.no. as the subsequent Roundoff activity need not be performed for same row again. So change the quarter in the appropriate row section only once for each seq.no in the middle quarter
                    For Counter5 = Counter4 To LBound(SortColNum) Step -1
                        If Trim(msfgtempform26.get_TextMatrix(RoundoffStartRow, SortColNum(Counter5))) <> Trim(msfgtempform26.get_TextMatrix(Z2, SortColNum(Counter5))) Then
                            'change needed only when previous sortcolumn has changed
                            'And change required only once for the same seq.no. since its quarter amount is changed once in the middle
                            samecategory = True
                            RowCount = Z2 + 1 'start row for adjusting the 4 quarter column in the later end to the form 26AS and round off such that UD-UR=diff
                            Exit For
                        End If
                    Next Counter5
                    If samecategory = True Then
                        Exit For
                    End If
                Next Z2


                ' the current row(l) is roundoff row(one before adjusted row), so as current row
                'and after the RowCount-1(current row has only one column altered for each category), so reduce the UR, UD by 1 as there will be change in the altered column for the rest of the group. Except all other group columns rounded cols remain the same.
                AddBeforeAndAfterroundedoff(RoundoffCols, RowCount, QtrColumn, False, msfgtempform26)

                Lastsort_Row = RowCount 'to remember the roundoff changed row 
            End If
        Next Counter4
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "FrmEret_Roundoff_Eachcategory", False, True)
    End Sub
End Class
