Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports TelvaNix.CustomMessageBox
Imports Microsoft.VisualBasic
Imports APT_Common_Update.EncDec
Imports TelvaNix.modCustomFunction
Partial Friend Class frmEreturnSubmit
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' StartRow is the header row and data runs from StartRow + 1 to EndRow. Each RoundoffCols
    ''' entry is matched as case-insensitive text inside a header cell.
    ''' </summary>
    Public Sub SortRoundoff_Differentcolumns(ByRef msfgtempform26 As AxwingridCAERPV1.Axwingrid, ByVal StartRow As Integer, ByVal EndRow As Integer, ByRef ReadArgStr As String, ByRef RoundoffCols() As String, ByVal RoundoffCols_Ubound As Integer, Optional ByVal RoundoffOnlyBasedOnTan As Boolean = False)
        On Error GoTo ErrHand
        Dim ExtraColNo As Integer, SortnAdjCols As Integer, i As Integer, j As Integer, roundoffcol() As Integer, k As Integer, l As Integer, sortKey As String, SortnRoundoffkey As String, TanCol As Integer, m As Integer
        ' sorting on rounding off columns basis so that can do to the rounding off columns to make zero value when added
        ' roundoff sorting: 1. Sort based on Namecol 2. Quarter which are same as above column which is called as base column 3. for creating extra column in grid for rounding off based column
        Dim SectionCol As Integer, QuarterBasedCol As Integer, NameCol As Integer, SLNOCol As Integer
        Dim TanSpace As String, PanSpace As String, RoundoffByTanPanCol As String
        ' Used to add extra column over which sorting need to be done to combine same section with different quarter values
        ' Commonly, used for 194q,24q,26q,26qe
        TanCol = -1
        TanSpace = "TanSpace"
        RoundoffByTanPanCol = getArgColVal(TanSpace, ReadArgStr)
        ' PanSpace below is tried only when no TanSpace column was resolved.
        If RoundoffByTanPanCol <> "" Then
            TanCol = getcolnum(getArgColVal("TanSpace", ReadArgStr), msfgtempform26, StartRow, "", True)
        End If
        If TanCol = -1 Then
            PanSpace = "PanSpace"
            RoundoffByTanPanCol = getArgColVal(PanSpace, ReadArgStr)
            If RoundoffByTanPanCol <> "" Then
                TanCol = getcolnum(getArgColVal("PanSpace", ReadArgStr), msfgtempform26, StartRow, "", True)
            End If
        End If

        ' Commonly, used for 26AS,26as,
        SectionCol = -1
        If getArgColVal("SectionCol", ReadArgStr) <> "" Then
            SectionCol = getcolnum(getArgColVal("SectionCol", ReadArgStr), msfgtempform26, StartRow, "", True)
        End If
        ' Commonly, used for 26AS,26as,
        QuarterBasedCol = -1
        If getArgColVal("QuarterBased", ReadArgStr) <> "" Then
            QuarterBasedCol = getcolnum(getArgColVal("QuarterBased", ReadArgStr), msfgtempform26, StartRow, "", True)
        End If

        NameCol = -1
        If getArgColVal("NAMECOL", ReadArgStr) <> "" Then
            NameCol = getcolnum(getArgColVal("NAMECOL", ReadArgStr), msfgtempform26, StartRow, "", True)
        End If

        SLNOCol = -1
        If getArgColVal("SLNOCOL", ReadArgStr) <> "" Then
            SLNOCol = getcolnum(getArgColVal("SLNOCOL", ReadArgStr), msfgtempform26, StartRow, "", True)
        End If

        If RoundoffOnlyBasedOnTan = False Then
            ' adding extra column for ie combining quarter values (all same child column) as 1 column value and the result goes into the extra
            ExtraColNo = msfgtempform26.Cols
            msfgtempform26.Cols = msfgtempform26.Cols + 1
            SortnAdjCols = 1
            ' sorting made for avoid blank sorting column(s) separating for appropriate other data sorting
            For i = StartRow + 1 To EndRow
                ' Rows with a blank quarter keep a blank sort value in the extra column.
                If Trim(msfgtempform26.get_TextMatrix(i, QuarterBasedCol)) <> "" Then
                    msfgtempform26.set_TextMatrix(i, ExtraColNo, Getquarter(msfgtempform26.get_TextMatrix(i, QuarterBasedCol)))
                End If
            Next
        End If
        ' adjusting for blank row sorting in between the same datas
        ' for step 2 , sorting need to be done within same Pan code because same quarter values can be added
        If StartRow + 1 <> EndRow Then
            msfgtempform26.Col = SLNOCol
            msfgtempform26.Row = StartRow + 1
            msfgtempform26.RowSel = EndRow
            msfgtempform26.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericDescending
        End If
        ' EndRow is pulled back to the last row with a serial number. If every serial cell is
        ' blank, EndRow stays as passed.
        For i = EndRow To StartRow + 1 Step -1
            If Trim(msfgtempform26.get_TextMatrix(i, SLNOCol)) <> "" Then
                EndRow = i
                Exit For
            End If
        Next

        ' finding the base columns based on the value from ini 
        ' ie from ini find the column which is containing name for eg "ADVN;
        ' name column is the base column
        ' sortkey for sorting the grid data
        ' SortnRoundoffkey for finding name col and section col for roundoff calculation

        If RoundoffOnlyBasedOnTan Then
            sortKey = NameCol & "#" & wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending & "," & TanCol & "#" & wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending
            ' k is the number of key columns. It sizes each helper grid as k * 3 + 4 columns, for
            ' example 3 * 3 + 4 = 13.
            k = 2 'Columns Roundoff and used for rounding off
        Else
            If SectionCol = -1 Then
                sortKey = NameCol & "#" & wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending & "," & TanCol & "#" & wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending & "," & ExtraColNo & "#" & wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
                k = 3 'Columns Roundoff and used for rounding off
            Else
                sortKey = NameCol & "#" & wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending & "," & TanCol & "#" & wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending & "," & SectionCol & "#" & wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending & "," & ExtraColNo & "#" & wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
                k = 4 'Columns Roundoff and used for rounding off
            End If
        End If

        modTB.Sort_GridData(msfgtempform26, StartRow, StartRow + 1, EndRow, sortKey, NameCol & "#" & wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending)

        ' resizing the roundoff array for the the variation of array size
        ReDim roundoffcol(RoundoffCols_Ubound)
        ' load those column which is used for rounding off values
        For j = LBound(RoundoffCols) To RoundoffCols_Ubound step +1
            ' The scan starts at SLNOCol, so a rounded column left of the serial column is never
            ' found. The first matching header wins.
            For i = SLNOCol To msfgtempform26.Cols - 1
                If InStr(1, Trim(msfgtempform26.get_TextMatrix(StartRow, i)), RoundoffCols(j), vbTextCompare) > 0 Then
                    roundoffcol(j) = i
                    'add a  dummy grid control for calculation purpose if it doesn't exist
                    If addGridControl(frmmain, MsfgRoundoffcols_Adjust & j) Then
                        CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & j)).Rows = 1
                        CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & j)).Cols = k * 3 + 4
                        ' Header row of the helper grid: column 0 labels the row, and column 1
                        ' keeps the source grid column index.
                        CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & j)).set_TextMatrix(0, 0, "row")
                        CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & j)).set_TextMatrix(0, 1, i)
                        If filemodule.ay_First_part >= 2022 Then
                            CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & j)).islimited = False
                        End If
                    Else
                        ' If the helper grid cannot be added, the method returns here before any
                        ' rounding is done.
                        For m = LBound(RoundoffCols) To j - 1
                            RemoveGridControl(MsfgRoundoffcols_Adjust & m)
                        Next
                        If SortnAdjCols > 0 Then msfgtempform26.Cols = msfgtempform26.Cols - SortnAdjCols
                        Exit Sub
                    End If
                    Exit For
                End If
            Next
        Next

        If RoundoffOnlyBasedOnTan Then
            ' These are the same key columns as sortKey, without sort orders, so grouping follows
            ' the sorted order.
            SortnRoundoffkey = NameCol & "#" & TanCol
        Else
            If SectionCol = -1 Then
                SortnRoundoffkey = NameCol & "#" & TanCol & "#" & ExtraColNo
            Else
                SortnRoundoffkey = NameCol & "#" & TanCol & "#" & SectionCol & "#" & ExtraColNo
            End If
        End If

        RoundoffValues_QuarterWise(msfgtempform26, StartRow, StartRow + 1, EndRow, SortnRoundoffkey, roundoffcol, SLNOCol)

        ' adding Total and adjred under which rounding off to be done
        AddBeforeAndAfterroundedoff(roundoffcol, StartRow + 1, 1, True, msfgtempform26)

        If SortnAdjCols > 0 Then msfgtempform26.Cols = msfgtempform26.Cols - SortnAdjCols

        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "FrmEret_SortRoundoff_Differentcolumns", False, True)
    End Sub
    Private Sub AddBeforeAndAfterroundedoff(ByRef roundoffcol() As Integer, ByVal From26asStartRow As Integer, ByRef TotalColNo As Integer, ByRef GrandTotal As Boolean, Optional ByRef msfgtempForm26as As AxwingridCAERPV1.Axwingrid = Nothing)
        On Error GoTo ErrHand
        Dim i As Integer, variance As Double, variance1 As Double, variance2 As Double, j As Integer
        Dim k As Integer, l As Integer, RowValue As Integer
        ' Every helper grid is read with the row count of MsfgRoundoffcols_0, so all must hold the
        ' same number of rows.
        k = CObj(frmmain.Controls("MsfgRoundoffcols_0")).rows - 1
        For i = 1 To k
            ' RowValue is the first helper row whose column 0 equals the first data row.
            If From26asStartRow = CObj(frmmain.Controls("MsfgRoundoffcols_0")).get_TextMatrix(i, 0) Then
                RowValue = i
                Exit For
            End If
        Next
        j = CObj(frmmain.Controls("MsfgRoundoffcols_0")).rows - 1
        For i = LBound(roundoffcol) To UBound(roundoffcol)
            variance = 0
            variance1 = 0
            For l = RowValue To j
                variance = variance + Val(CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & i)).get_TextMatrix(l, 1))
                variance1 = variance1 + Val(CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & i)).get_TextMatrix(l, 2))
            Next
            ' Totals are cut to two decimals so float residue does not reach the comparison below.
            variance = twoDigit_decimalNumber(variance)
            variance1 = twoDigit_decimalNumber(variance1)
            If GrandTotal Then
                ' The total row is appended after summing, so it is not counted in its own total.
                CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & i)).AddItem("")
                CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & i)).set_TextMatrix((j + 1), TotalColNo, variance)
                CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & i)).set_TextMatrix((j + 1), TotalColNo + 1, variance1)
                ' Int rounds half up toward minus infinity, for example 1000.60 to 1001 and -2.5
                ' to -2. With a rounded-row sum of 999, variance2 = 2 and 2 is added back through
                ' the rows.
                variance = Int(variance + 0.5)
                variance2 = variance - variance1
                If variance2 > 0 Then
                    AdjustRoundOffdiffer(frmmain.Controls(MsfgRoundoffcols_Adjust & i), msfgtempForm26as, "INC", variance2, 6, RowValue, j)
                ElseIf variance2 < 0 Then
                    AdjustRoundOffdiffer(frmmain.Controls(MsfgRoundoffcols_Adjust & i), msfgtempForm26as, "DEC", Abs(variance2), 6, RowValue, j)
                End If
                ' After the grand total pass, the helper grid is removed from frmmain.
                RemoveGridControl(MsfgRoundoffcols_Adjust & i)
            Else
                ' Without a grand total, the sums overwrite the last existing row, and the
                ' difference goes one column further right.
                CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & i)).set_TextMatrix(j, TotalColNo, variance)
                CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & i)).set_TextMatrix(j, TotalColNo + 1, variance1)
                variance2 = subtract_twoDigitDecimal_double(variance, variance1)
                CObj(frmmain.Controls(MsfgRoundoffcols_Adjust & i)).set_TextMatrix(j, TotalColNo + 2, variance2)
            End If
        Next
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "FrmEret_AddBeforeAndAfterroundedoff", False, True)
    End Sub

End Class
