' Keeps a grid's cell text in memory as an array of rows, each row an array of cell structures,
' and serves it through the members the base grid control declares, such as TextMatrix, Rows,
' Cols, Text, Clip, Sort, AddItem and RemoveItem. Row and column counts live in PropRows and
' PropCols. The resize and insert paths keep the cell arrays, the blank row template
' VBFlexGridDefaultCols and those counts in step. The text, clipboard and sort members share the
' active cell (Row, Col) and the selection extent (RowSel, ColSel), reading them as a normalized
' rectangle from GetSelRangeStruct, and cursor changes go through SetRowColParams, which applies
' only the fields flagged in its mask. The constructor runs InitializeGrid first, giving a 2 by 2
' grid, and a cursor value of -1 marks a grid with no cells.
Imports System.Runtime.InteropServices

''' <summary>
''' Overrides the inherited grid members so that cell storage, selection and sorting are handled by
''' the arrays and fields below.
''' </summary>
Public Class winhidegrid
    Inherits AxwingridCAERPV1.Axwingrid

    ''' <summary>
    ''' Cell cap used while PropIsLimited is True: 30000 rows times 100 columns, 3,000,000 cells.
    ''' Let_Rows, Let_Cols, the IsLimited setter and AddItem_Proc compare Rows times Cols against
    ''' it.
    ''' </summary>
    Private Const LimitedVersionCellsCount As Double = (30000 * 100)

    ''' <summary>
    ''' All cell text, addressed as rows(r).cols(c); once built it holds PropRows rows of PropCols
    ''' cells each, and it is Nothing after the rows are erased.
    ''' </summary>
    Private VBFlexGridCells As TROWS
    ''' <summary>
    ''' Row and Col are the active cell and the selection anchor; RowSel and ColSel are the opposite
    ''' corner, which may lie above or left of the anchor, and -1 in any of them means no cell.
    ''' </summary>
    Private VBFlexGridRow As Integer
    Private VBFlexGridCol As Integer
    Private VBFlexGridRowSel As Integer
    Private VBFlexGridColSel As Integer
    ''' <summary>
    ''' Blank row template copied from a freshly allocated row, so each of its cell texts is
    ''' Nothing; new rows and Clear copy it with lset, so it must hold at least PropCols cells, and
    ''' Let_Cols resizes it together with the rows.
    ''' </summary>
    Private VBFlexGridDefaultCols As TCOLS
    ''' <summary>
    ''' Sort setting stored by Let_Sort and read while that call sorts.
    ''' </summary>
    Private VBFlexGridSort As wingridCAERPV1.FlexSortConstants
    Private PropRows As Integer
    Private PropCols As Integer
    Private PropTag As String
    Private PropName As String
    Private PropFillStyle As wingridCAERPV1.FlexFillStyleConstants
    ''' <summary>
    ''' When True, Rows times Cols may not exceed LimitedVersionCellsCount; InitializeGrid turns it
    ''' on.
    ''' </summary>
    Private PropIsLimited As Boolean
    ''' <summary>
    ''' Bit flags for TROWCOLPARAMS.Mask, combined with Or, telling SetRowColParams which of row,
    ''' col, rowsel and colsel to apply.
    ''' </summary>
    Private Const RCPM_ROW As Integer = 1
    Private Const RCPM_COL As Integer = 2
    Private Const RCPM_ROWSEL As Integer = 4
    Private Const RCPM_COLSEL As Integer = 8
    ''' <summary>
    ''' One cell; its text is Nothing until written, which TextMatrix reads back as an empty string.
    ''' </summary>
    Private Structure TCELL
        Dim text As String
    End Structure
    ''' <summary>
    ''' A row of cells wrapping an array, so assigning one TCOLS to another shares that array; lset
    ''' copies the cells into a new array instead.
    ''' </summary>
    Private Structure TCOLS
        Dim cols() As TCELL
    End Structure
    Private Structure TROWS
        Dim rows() As TCOLS
    End Structure
    ''' <summary>
    ''' Selection rectangle filled by GetSelRangeStruct with toprow &lt;= BottomRow and LeftCol
    ''' &lt;= RightCol.
    ''' </summary>
    Private Structure TSELRANGE
        Dim LeftCol As Integer
        Dim toprow As Integer
        Dim RightCol As Integer
        Dim BottomRow As Integer
    End Structure
    ''' <summary>
    ''' Requested cursor change for SetRowColParams; only fields whose RCPM bit is set in Mask are
    ''' read.
    ''' </summary>
    Private Structure TROWCOLPARAMS
        Dim Mask As Integer
        Dim row As Integer
        Dim col As Integer
        Dim rowsel As Integer
        Dim colsel As Integer
    End Structure

    '---- private procedures __________________________________________________

    'InitFlexGridCells will initialize the grid's data structure. If it was not already
    'initialized. Calculates the grid's row and column extents.
    Private Sub InitFlexGridCells(Optional ByVal calledfrom As Byte = 0)
        ' calledfrom 1 comes from Let_Rows and AddItem_Proc and leaves the column cursor alone; 2
        ' comes from Let_Cols and leaves the row cursor alone; 0 resets both to 0.
        Dim i As Integer
        'already intiialized?
        If Not VBFlexGridCells.rows Is Nothing Then
            ' Storage counts as built only when row 0 already has cells, so rows that were created
            ' while the column count was 0 are rebuilt here once columns are added.
            If Not VBFlexGridCells.rows(0).cols Is Nothing AndAlso VBFlexGridCells.rows(0).cols.Length > 0 Then
                Exit Sub
            End If
        End If
        'calculate rows and columns
        If PropRows < 1 And PropCols < 1 Then
            'don't initialize cell data structure
            VBFlexGridRow = -1
            ' All four cursor fields become -1, which Text, Clip, Sort and the Row and Col setters
            ' treat as having no active cell.
            VBFlexGridCol = -1
            VBFlexGridRowSel = VBFlexGridRow
            VBFlexGridColSel = VBFlexGridCol
            Exit Sub
        End If
        'initialize cell data structure
        If PropRows > 0 Then ReDim VBFlexGridCells.rows(0 To PropRows - 1)
        ' Each row gets its own array of PropCols cells; with PropCols 0 the rows stay without
        ' cells until Let_Cols calls back in with columns.
        For i = 0 To PropRows - 1
            With VBFlexGridCells.rows(i)
                If PropCols > 0 Then ReDim .cols(0 To PropCols - 1)
            End With
        Next i
        ' Row 0 is still blank at this point, so copying it yields the blank template later used
        ' for new and cleared rows.
        If PropRows > 0 Then lset(VBFlexGridDefaultCols, VBFlexGridCells.rows(0))
        ' Example: Let_Rows going from 0 to 5 rows passes 1, so Row and RowSel become 0 while Col
        ' and ColSel keep their values.
        If calledfrom <> 2 Then VBFlexGridRow = 0
        If calledfrom <> 1 Then VBFlexGridCol = 0
        If calledfrom <> 2 Then VBFlexGridRowSel = VBFlexGridRow
        If calledfrom <> 1 Then VBFlexGridColSel = VBFlexGridCol
    End Sub
    ''' <summary>
    ''' Copies src into dest cell by cell through a freshly sized array, so dest never shares src's
    ''' array and a later edit to one row does not show in the other; it reads PropCols cells from
    ''' src, so src must have at least that many.
    ''' </summary>
    Private Sub lset(ByRef dest As TCOLS, ByVal src As TCOLS)
        Dim i As Integer

        ReDim dest.cols(PropCols - 1) 'to handle for variable length strings
        For i = 0 To PropCols - 1
            dest.cols(i) = src.cols(i)
        Next i
    End Sub
    ''' <summary>
    ''' Single-cell overload; only the text is copied.
    ''' </summary>
    Private Sub lset(ByRef dest As TCELL, ByVal src As TCELL)
        dest.text = src.text 'reset the variable length string
    End Sub
    ''' <summary>
    ''' Frees the cell storage and the template; calledfrom follows the same rule as
    ''' InitFlexGridCells, so a cursor axis the caller leaves alone keeps its value and the others
    ''' become -1.
    ''' </summary>
    Private Sub EraseFlexGridCells(Optional ByVal calledfrom As Byte = 0)
        'deallocate grid memory
        If VBFlexGridCells.rows Is Nothing Then Exit Sub
        VBFlexGridCells.rows = Nothing
        VBFlexGridDefaultCols.cols = Nothing
        If calledfrom <> 2 Then VBFlexGridRow = -1
        If calledfrom <> 1 Then VBFlexGridCol = -1
        If calledfrom <> 2 Then VBFlexGridRowSel = VBFlexGridRow
        If calledfrom <> 1 Then VBFlexGridColSel = VBFlexGridCol
    End Sub
    ''' <summary>
    ''' Orders anchor and extent into a rectangle whatever the selection direction. Example: Row 5,
    ''' RowSel 2, Col 1, ColSel 3 gives rows 2 to 5 and columns 1 to 3.
    ''' </summary>
    Private Sub GetSelRangeStruct(ByRef SelRange As TSELRANGE)
        If VBFlexGridRow > VBFlexGridRowSel Then
            SelRange.toprow = VBFlexGridRowSel
        Else
            SelRange.toprow = VBFlexGridRow
        End If
        If VBFlexGridRowSel > VBFlexGridRow Then
            SelRange.BottomRow = VBFlexGridRowSel
        Else
            SelRange.BottomRow = VBFlexGridRow
        End If
        If VBFlexGridCol > VBFlexGridColSel Then
            SelRange.LeftCol = VBFlexGridColSel
        Else
            SelRange.LeftCol = VBFlexGridCol
        End If
        If VBFlexGridColSel > VBFlexGridCol Then
            SelRange.RightCol = VBFlexGridColSel
        Else
            SelRange.RightCol = VBFlexGridCol
        End If
    End Sub
    '---- private sorting procedures __________________________________________

    Private Function GetColSeparator() As String
        ' Clip text and AddItem strings split columns on a tab; Clip text splits rows on a
        ' carriage return.
        GetColSeparator = vbTab
    End Function
    Private Function GetRowSeparator() As String
        GetRowSeparator = vbCr
    End Function
    ''' <summary>
    ''' Merges the sorted rows LeftRow..Middle with the sorted rows Middle + 1..RightRow,
    ''' comparing only column col. Only the left half is copied out. For example, Left 0, Middle 2,
    ''' Right 4 copies rows 0 to 2 into StoreArray and merges them with rows 3 and 4 in place.
    ''' </summary>
    Private Sub InplaceMergeSort(ByVal LeftRow As Integer, ByVal Middle As Integer, ByVal RightRow As Integer, ByVal col As Integer, ByRef Data() As TCOLS, ByVal Sort As wingridCAERPV1.FlexSortConstants)
        ' The merge is stable because a right-half row is taken only when it compares strictly
        ' less, so equal rows keep their order; this is what lets Let_Sort sort one column after
        ' another without losing the earlier ordering.
        Dim k As Integer, cmp As Integer, j As Integer, l As Integer
        Dim p As Decimal, q As Decimal, r As Date
        Dim s As Date, t As Double, x As Double
        Dim StoreArray() As TCOLS
        ReDim StoreArray(Middle - LeftRow)
        l = 0
        ' When this loop ends, j equals Middle + 1, the first row of the right half, and the merge
        ' loop below starts from there without setting j again.
        For j = LeftRow To Middle
            lset(StoreArray(l), Data(j))
            l = l + 1 'increment position of our temp array
        Next j
        l = 0
        k = LeftRow
        ' Writes go to Data(k) while k stays below j, so no right-half row is overwritten before
        ' it is read. Trace, numeric ascending, rows 2, 5 | 3, 4: 2 comes from the copy, then 3
        ' and 4 from the right half, and the loop stops with 5 still in the copy.
        Do While j <= RightRow And l <= UBound(StoreArray)
            cmp = 0
            Select Case Sort
                Case wingridCAERPV1.FlexSortConstants.flexSortGenericAscending, wingridCAERPV1.FlexSortConstants.flexSortGenericDescending
                    ' Generic order compares as numbers only when both texts are numeric;
                    ' otherwise both go through the string < and > operators, so "10" against "9a"
                    ' sorts by text.
                    If (Not IsNumeric(Data(j).cols(col).text)) Or (Not IsNumeric(StoreArray(l).cols(col).text)) Then
                        If Data(j).cols(col).text < StoreArray(l).cols(col).text Then
                            cmp = -1
                        ElseIf Data(j).cols(col).text > StoreArray(l).cols(col).text Then
                            cmp = 1
                        End If
                    Else
                        t = 0
                        x = 0
                        ' Conversion failures are ignored, so a text that cannot become a Double
                        ' stays 0 and sorts as zero.
                        On Error Resume Next
                        t = Data(j).cols(col).text
                        x = StoreArray(l).cols(col).text
                        On Error GoTo 0
                        cmp = Math.Sign(t - x)
                    End If
                    If Sort = wingridCAERPV1.FlexSortConstants.flexSortGenericDescending Then cmp = -cmp
                Case wingridCAERPV1.FlexSortConstants.flexSortNumericAscending, wingridCAERPV1.FlexSortConstants.flexSortNumericDescending
                    t = 0
                    x = 0
                    ' Numeric order treats any text that fails conversion, an empty cell for
                    ' example, as 0.
                    On Error Resume Next
                    t = Data(j).cols(col).text
                    x = StoreArray(l).cols(col).text
                    On Error GoTo 0
                    cmp = Math.Sign(t - x)
                    If Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericDescending Then cmp = -cmp
                Case wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAsending, wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseDecending
                    ' Math.Sign folds String.Compare's result to -1, 0 or 1 so the descending flip
                    ' is a plain negation.
                    cmp = Math.Sign(String.Compare(Data(j).cols(col).text, StoreArray(l).cols(col).text, StringComparison.CurrentCultureIgnoreCase))
                    If Sort = wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseDecending Then cmp = -cmp
                Case wingridCAERPV1.FlexSortConstants.flexSortStringAscending, wingridCAERPV1.FlexSortConstants.flexSortStringDescending
                    cmp = Math.Sign(String.Compare(Data(j).cols(col).text, StoreArray(l).cols(col).text, StringComparison.CurrentCulture))
                    If Sort = wingridCAERPV1.FlexSortConstants.flexSortStringDescending Then cmp = -cmp
                Case wingridCAERPV1.FlexSortConstants.flexSortCurrencyAscending, wingridCAERPV1.FlexSortConstants.flexSortCurrencyDescending
                    p = 0
                    q = 0
                    ' Currency order compares as Decimal; texts that fail conversion stay 0.
                    On Error Resume Next
                    p = Data(j).cols(col).text
                    q = StoreArray(l).cols(col).text
                    On Error GoTo 0
                    cmp = Math.Sign(p - q)
                    If Sort = wingridCAERPV1.FlexSortConstants.flexSortCurrencyDescending Then cmp = -cmp
                Case wingridCAERPV1.FlexSortConstants.flexSortDateAscending, wingridCAERPV1.FlexSortConstants.flexSortDateDecending
                    ' Nothing gives the default Date value, which an unparsable text keeps; the
                    ' two values are compared through their OLE automation numbers.
                    r = Nothing
                    s = Nothing
                    On Error Resume Next
                    r = CDate(Data(j).cols(col).text)
                    s = CDate(StoreArray(l).cols(col).text)
                    On Error GoTo 0
                    cmp = Math.Sign(r.ToOADate() - s.ToOADate())
                    If Sort = wingridCAERPV1.FlexSortConstants.flexSortDateDecending Then cmp = -cmp
            End Select
            ' Ties (cmp 0), and any sort setting not listed above, take the left-half row first.
            If cmp < 0 Then
                lset(Data(k), Data(j)) 'copy current value into data array
                j = j + 1 'increment our position
            Else
                lset(Data(k), StoreArray(l)) 'copy current value into data array
                l = l + 1
            End If
            k = k + 1
        Loop
        ' Left-half rows still in the copy go to the end; right-half rows left over are already in
        ' their final place.
        Do While l <= UBound(StoreArray)
            lset(Data(k), StoreArray(l)) 'copy current value into data array
            k = k + 1
            l = l + 1
        Loop

    End Sub
    Private Sub QuickSortGrid(ByRef Data() As TCOLS, ByRef inLow As Integer, ByRef inHi As Integer, ByVal col As Integer, ByVal Sort As wingridCAERPV1.FlexSortConstants)
        Dim pivot As Object
        Dim tmpSwap As TCOLS
        Dim tmpLow As Integer
        Dim tmpHi As Integer

        tmpLow = inLow
        tmpHi = inHi

        pivot = Data((inLow + inHi) \ 2).cols(col).text

        Do While (tmpLow <= tmpHi)
            Do While (Compare_QuickSort(Data(tmpLow).cols(col).text, pivot, Sort) = -1)
                If (tmpLow < inHi) Then
                    tmpLow = tmpLow + 1
                Else
                    Exit Do
                End If
            Loop

            Do While (Compare_QuickSort(pivot, Data(tmpHi).cols(col).text, Sort) = -1)
                If (tmpHi > inLow) Then
                    tmpHi = tmpHi - 1
                Else
                    Exit Do
                End If
            Loop

            If (tmpLow <= tmpHi) Then
                If (tmpLow < tmpHi) Then
                    lset(tmpSwap, Data(tmpLow))
                    lset(Data(tmpLow), Data(tmpHi))
                    Data(tmpHi) = tmpSwap
                End If

                tmpLow = tmpLow + 1
                tmpHi = tmpHi - 1
            End If
        Loop
        If (inLow < tmpHi) Then
            QuickSortGrid(Data, inLow, tmpHi, col, Sort)
        End If

        If (tmpLow < inHi) Then
            QuickSortGrid(Data, tmpLow, inHi, col, Sort)
        End If
    End Sub
    Private Sub QuickSortGrid_Numeric(ByRef Data() As TCOLS, ByRef inLow As Integer, ByRef inHi As Integer, ByVal col As Integer, ByVal Sort As wingridCAERPV1.FlexSortConstants)
        Dim pivot As Double
        Dim tmpSwap As TCOLS
        Dim tmpLow As Integer
        Dim tmpHi As Integer
        Dim tmpsingle As Double

        tmpLow = inLow
        tmpHi = inHi

        pivot = 0
        On Error Resume Next
        pivot = Data((inLow + inHi) \ 2).cols(col).text
        On Error GoTo 0

        Do While (tmpLow <= tmpHi)

            If Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending Then
                tmpsingle = 0
                On Error Resume Next
                tmpsingle = Data(tmpLow).cols(col).text
                On Error GoTo 0
                Do While (tmpsingle < pivot)
                    If (tmpLow < inHi) Then
                        tmpLow = tmpLow + 1
                        tmpsingle = 0
                        On Error Resume Next
                        tmpsingle = Data(tmpLow).cols(col).text
                        On Error GoTo 0
                    Else
                        Exit Do
                    End If
                Loop

                tmpsingle = 0
                On Error Resume Next
                tmpsingle = Data(tmpHi).cols(col).text
                On Error GoTo 0
                Do While (pivot < tmpsingle)
                    If (tmpHi > inLow) Then
                        tmpHi = tmpHi - 1
                        tmpsingle = 0
                        On Error Resume Next
                        tmpsingle = Data(tmpHi).cols(col).text
                        On Error GoTo 0
                    Else
                        Exit Do
                    End If
                Loop
            Else
                tmpsingle = 0
                On Error Resume Next
                tmpsingle = Data(tmpLow).cols(col).text
                On Error GoTo 0
                Do While (tmpsingle > pivot)
                    If (tmpLow < inHi) Then
                        tmpLow = tmpLow + 1
                        tmpsingle = 0
                        On Error Resume Next
                        tmpsingle = Data(tmpLow).cols(col).text
                        On Error GoTo 0
                    Else
                        Exit Do
                    End If
                Loop

                tmpsingle = 0
                On Error Resume Next
                tmpsingle = Data(tmpHi).cols(col).text
                On Error GoTo 0
                Do While (pivot > tmpsingle)
                    If (tmpHi > inLow) Then
                        tmpHi = tmpHi - 1
                        tmpsingle = 0
                        On Error Resume Next
                        tmpsingle = Data(tmpHi).cols(col).text
                        On Error GoTo 0
                    Else
                        Exit Do
                    End If
                Loop

            End If

            If (tmpLow <= tmpHi) Then
                If (tmpLow < tmpHi) Then
                    lset(tmpSwap, Data(tmpLow))
                    lset(Data(tmpLow), Data(tmpHi))
                    lset(Data(tmpHi), tmpSwap)
                End If

                tmpLow = tmpLow + 1
                tmpHi = tmpHi - 1
            End If
        Loop
        If (inLow < tmpHi) Then
            QuickSortGrid_Numeric(Data, inLow, tmpHi, col, Sort)
        End If

        If (tmpLow < inHi) Then
            QuickSortGrid_Numeric(Data, tmpLow, inHi, col, Sort)
        End If
    End Sub
    Private Sub QuickSortGrid_String(ByRef Data() As TCOLS, ByVal inLow As Integer, ByVal inHi As Integer, ByVal col As Integer, ByVal Sort As wingridCAERPV1.FlexSortConstants)
        Dim pivot As String
        Dim tmpSwap As TCOLS
        Dim tmpLow As Integer
        Dim tmpHi As Integer

        tmpLow = inLow
        tmpHi = inHi

        pivot = Data((inLow + inHi) \ 2).cols(col).text

        Do While (tmpLow <= tmpHi)

            If Sort = wingridCAERPV1.FlexSortConstants.flexSortStringAscending Then
                Do While (Data(tmpLow).cols(col).text < pivot)
                    If (tmpLow < inHi) Then
                        tmpLow = tmpLow + 1
                    Else
                        Exit Do
                    End If
                Loop

                Do While (pivot < Data(tmpHi).cols(col).text)
                    If (tmpHi > inLow) Then
                        tmpHi = tmpHi - 1
                    Else
                        Exit Do
                    End If
                Loop
            Else
                Do While (Data(tmpLow).cols(col).text > pivot)
                    If (tmpLow < inHi) Then
                        tmpLow = tmpLow + 1
                    Else
                        Exit Do
                    End If
                Loop

                Do While (pivot > Data(tmpHi).cols(col).text)
                    If (tmpHi > inLow) Then
                        tmpHi = tmpHi - 1
                    Else
                        Exit Do
                    End If
                Loop
            End If
            If (tmpLow <= tmpHi) Then
                If (tmpLow < tmpHi) Then
                    lset(tmpSwap, Data(tmpLow))
                    lset(Data(tmpLow), Data(tmpHi))
                    lset(Data(tmpHi), tmpSwap)
                End If

                tmpLow = tmpLow + 1
                tmpHi = tmpHi - 1
            End If
        Loop
        If (inLow < tmpHi) Then
            QuickSortGrid_String(Data, inLow, tmpHi, col, Sort)
        End If

        If (tmpLow < inHi) Then
            QuickSortGrid_String(Data, tmpLow, inHi, col, Sort)
        End If
    End Sub
    Private Function Compare_QuickSort(ByRef value1 As Object, ByRef value2 As Object, ByRef Sort As wingridCAERPV1.FlexSortConstants) As Integer
        Dim p As Decimal, q As Decimal, r As Date, s As Date, t As Double, x As Double

        Compare_QuickSort = 0
        Select Case Sort
            Case wingridCAERPV1.FlexSortConstants.flexSortGenericAscending, wingridCAERPV1.FlexSortConstants.flexSortGenericDescending
                If (Not IsNumeric(value1)) Or (Not IsNumeric(value2)) Then
                    If value1 < value2 Then
                        Compare_QuickSort = -1
                    ElseIf value1 > value2 Then
                        Compare_QuickSort = 1
                    End If
                Else
                    t = 0
                    x = 0
                    On Error Resume Next
                    t = value1
                    x = value2
                    On Error GoTo 0
                    Compare_QuickSort = Math.Sign(t - x)
                End If
                If Sort = wingridCAERPV1.FlexSortConstants.flexSortGenericDescending Then Compare_QuickSort = -Compare_QuickSort
            Case wingridCAERPV1.FlexSortConstants.flexSortNumericAscending, wingridCAERPV1.FlexSortConstants.flexSortNumericDescending

                t = 0
                x = 0
                On Error Resume Next
                t = value1
                x = value2
                On Error GoTo 0
                Compare_QuickSort = Math.Sign(t - x)
                If Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericDescending Then Compare_QuickSort = -Compare_QuickSort
            Case wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAsending, wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseDecending
                Compare_QuickSort = Math.Sign(String.Compare(CStr(value1), CStr(value2), StringComparison.CurrentCultureIgnoreCase))
                If Sort = wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseDecending Then Compare_QuickSort = -Compare_QuickSort
            Case wingridCAERPV1.FlexSortConstants.flexSortStringAscending, wingridCAERPV1.FlexSortConstants.flexSortStringDescending
                Compare_QuickSort = Math.Sign(String.Compare(CStr(value1), CStr(value2), StringComparison.CurrentCulture))
                If Sort = wingridCAERPV1.FlexSortConstants.flexSortStringDescending Then Compare_QuickSort = -Compare_QuickSort
            Case wingridCAERPV1.FlexSortConstants.flexSortCurrencyAscending, wingridCAERPV1.FlexSortConstants.flexSortCurrencyDescending
                p = 0
                q = 0
                On Error Resume Next
                p = value1
                q = value2
                On Error GoTo 0
                Compare_QuickSort = Math.Sign(p - q)
                If Sort = wingridCAERPV1.FlexSortConstants.flexSortCurrencyDescending Then Compare_QuickSort = -Compare_QuickSort
            Case wingridCAERPV1.FlexSortConstants.flexSortDateAscending, wingridCAERPV1.FlexSortConstants.flexSortDateDecending
                r = Nothing
                s = Nothing
                On Error Resume Next
                r = CDate(value1)
                s = CDate(value2)
                On Error GoTo 0
                Compare_QuickSort = Math.Sign(r.ToOADate() - s.ToOADate())
                If Sort = wingridCAERPV1.FlexSortConstants.flexSortDateDecending Then Compare_QuickSort = -Compare_QuickSort
        End Select
    End Function
    ''' <summary>
    ''' Splits LeftRow..RightRow in half, sorts each half on column col recursively and merges them;
    ''' a range with LeftRow &gt;= RightRow is left as is. Example: rows 0 to 4 split into 0 to 2
    ''' and 3 to 4.
    ''' </summary>
    Private Sub MergeSortRec(ByVal LeftRow As Integer, ByVal RightRow As Integer, ByVal col As Integer, ByRef Data() As TCOLS, ByVal Sort As wingridCAERPV1.FlexSortConstants)
        Dim midpoint As Integer

        midpoint = (LeftRow + RightRow) \ 2

        If LeftRow < RightRow Then
            MergeSortRec(LeftRow, midpoint, col, Data, Sort)
            MergeSortRec(midpoint + 1, RightRow, col, Data, Sort)
            InplaceMergeSort(LeftRow, midpoint, RightRow, col, Data, Sort)
        End If
    End Sub
    Private Sub BubbleSortIter(ByVal First As Integer, ByVal last As Integer, ByVal col As Integer, ByRef Data() As TCOLS)
        Dim NewLast As Integer, Compare As Integer, Index As Integer
        Dim Temp As TCOLS

        Do While last > First
            NewLast = First
            For Index = First To last - 1
                Compare = 0
                If Compare > 0 Then
                    lset(Temp, Data(Index + 1))
                    lset(Data(Index + 1), Data(Index))
                    lset(Data(Index), Temp)
                    NewLast = Index
                End If
            Next Index
            last = NewLast
        Loop
    End Sub
    '---- public procedures : winhidegrid properties and methods________________________________

    Public Overrides Property TextMatrix(ByVal row As Integer, ByVal col As Integer) As String
        Get
            ' Row and column are checked against PropRows and PropCols, and anything outside
            ' 0..count-1 raises error 381.
            If row < 0 Or row > PropRows - 1 Or (col < 0 Or col > PropCols - 1) Then Err.Raise(381, , "Subscript out of range")
            Dim CellText As String
            CellText = VBFlexGridCells.rows(row).cols(col).text
            TextMatrix = CellText
            CellText = Nothing
            ' A never-written cell holds Nothing, so the getter hands back an empty string
            ' instead.
            If TextMatrix = Nothing Then TextMatrix = ""
        End Get
        Set(ByVal Value As String)
            If row < 0 Or row > PropRows - 1 Or (col < 0 Or col > PropCols - 1) Then Err.Raise(381, , "Subscript out of range")
            VBFlexGridCells.rows(row).cols(col).text = Nothing
            VBFlexGridCells.rows(row).cols(col).text = Value
        End Set
    End Property
    Public Overrides Property Rows() As Integer
        Get
            Rows = PropRows
        End Get
        Set(ByVal value As Integer)
            Let_Rows(value)
        End Set
    End Property
    ''' <summary>
    ''' Resizes rows one of three ways: allocate from nothing, erase when the count drops below 1,
    ''' or keep existing rows and add or drop rows at the end; afterwards the row cursor is pulled
    ''' back inside the grid.
    ''' </summary>
    Private Sub Let_Rows(ByVal value As Integer)
        Dim r As TROWCOLPARAMS
        Dim i As Integer

        'Check For Error
        If value < 0 Then
            Err.Raise(30009, , "Invalid Row value")
        ElseIf PropIsLimited And (value * PropCols) > LimitedVersionCellsCount Then
            Err.Raise(30010, , "Invalid Row value. (Rows X Cols) cannot exceed (30000 X 100) in Limited version.")
        End If

        If value > 0 And PropRows < 1 Then
            'we went from zero to a positive number, so create new dataset
            PropRows = value
            ' Passing 1 keeps the current column cursor, since only rows changed.
            InitFlexGridCells(1)
        ElseIf value < 1 And PropRows > 0 Then
            'we went from a positive number of rows to zero, so dispose dataset
            PropRows = value
            EraseFlexGridCells(1)
        ElseIf value <> PropRows Then
            'sanity check was made on our desired record count prior to calling this method
            ReDim Preserve VBFlexGridCells.rows(0 To value - 1)
            If value > PropRows Then
                'adding new rows
                ReDim Preserve VBFlexGridCells.rows(0 To value - 1)
                ' PropRows becomes the index of the first new row, so the loop fills only the
                ' added rows with blank template copies. Example: going from 3 to 5 rows makes
                ' PropRows 4 and fills rows 3 and 4.
                PropRows = PropRows + 1
                For i = PropRows - 1 To value - 1
                    lset(VBFlexGridCells.rows(i), VBFlexGridDefaultCols)
                Next i
            End If
            PropRows = value
        Else

            PropRows = value
        End If


        ' The mask stays 0 while the cursor is still inside, and SetRowColParams then changes
        ' nothing. Example: 10 rows cut to 5 with Row 8 sets row to 4; after an erase the cursor
        ' is already -1 and needs no clamp.
        If VBFlexGridRow > PropRows - 1 Then
            r.Mask = r.Mask Or RCPM_ROW
            r.row = PropRows - 1
        End If
        If VBFlexGridRowSel > PropRows - 1 Then
            r.Mask = r.Mask Or RCPM_ROWSEL
            r.rowsel = PropRows - 1
        End If
        SetRowColParams(r)
    End Sub
    Public Overrides Property Cols() As Integer
        Get
            Cols = PropCols
        End Get
        Set(ByVal value As Integer)
            Let_Cols(value)
        End Set
    End Property
    ''' <summary>
    ''' Mirrors Let_Rows for columns: every row's cell array and the blank template are resized
    ''' together, so lset, which copies PropCols cells from the template, stays within it.
    ''' </summary>
    Private Sub Let_Cols(ByVal value As Integer)
        Dim rcp As TROWCOLPARAMS
        Dim i As Integer

        'Perform sanity checking on the column count variable
        If value < 0 Then
            Err.Raise(30010, , "Invalid Col value")
        ElseIf PropIsLimited And (value * PropRows) > LimitedVersionCellsCount Then
            Err.Raise(30010, , "Invalid Col value. (Rows X Cols) cannot exceed (30000 X 100) in Limited version.")
        End If

        If value > 0 And PropCols < 1 Then
            'we're adding to a NULL dataset
            PropCols = value
            ' Passing 2 keeps the row cursor and resets only the column cursor to 0.
            InitFlexGridCells(2)
        ElseIf value < 1 And PropCols > 0 Then
            'we tried to remove the last column
            PropCols = value
            EraseFlexGridCells(2)
        ElseIf value <> PropCols Then
            'otherwise, we must be dealing with a column count <> itself
            'and where the new count is not the lower boundary
            If value > PropCols Then
                'the number of columns in our dataset needs to be increased by one
                'or more depending upon if we're adding to one or more than
                'one existing row
                PropCols = PropCols + 1

                ' ReDim Preserve keeps each row's existing cells; the added cells start with
                ' Nothing text, like the template's.
                If PropRows > 0 Then
                    For i = 0 To PropRows - 1
                        ReDim Preserve VBFlexGridCells.rows(i).cols(value - 1)
                    Next i
                End If
                ReDim Preserve VBFlexGridDefaultCols.cols(value - 1)
            Else
                'the number of columns in our dataset needs to be decreased by one
                'or more depending upon the original number of columns in our dataset
                If PropRows > 0 Then
                    For i = 0 To PropRows - 1
                        ' Narrowing drops the rightmost cells of every row and of the template.
                        ReDim Preserve VBFlexGridCells.rows(i).cols(value - 1)
                    Next
                End If
                ReDim Preserve VBFlexGridDefaultCols.cols(value - 1)
            End If
            PropCols = value
        Else

            PropCols = value
        End If


        'fix the col and colsel because they are out of bounds
        If VBFlexGridCol > PropCols - 1 Then
            ' Example: 6 columns cut to 3 with Col 4 and ColSel 5 moves both to column 2.
            rcp.Mask = rcp.Mask Or RCPM_COL
            rcp.col = PropCols - 1
        End If
        If VBFlexGridColSel > PropCols - 1 Then
            rcp.Mask = rcp.Mask Or RCPM_COLSEL
            rcp.colsel = PropCols - 1
        End If
        SetRowColParams(rcp)
    End Sub
    Public Overrides Property FillStyle() As wingridCAERPV1.FlexFillStyleConstants
        Get
            FillStyle = PropFillStyle
        End Get
        Set(ByVal value As wingridCAERPV1.FlexFillStyleConstants)
            Let_FillStyle(value)
        End Set
    End Property
    ''' <summary>
    ''' Only single and repeat fill are accepted; any other value raises error 380 and keeps the
    ''' previous style, which Let_Text reads to decide how many cells one assignment fills.
    ''' </summary>
    Private Sub Let_FillStyle(ByVal value As wingridCAERPV1.FlexFillStyleConstants)
        Select Case value
            Case wingridCAERPV1.FlexFillStyleConstants.flexFillSingle, wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                PropFillStyle = value
            Case Else
                Err.Raise(380)
        End Select
    End Sub
    Public Overrides Property IsLimited() As Boolean
        Get
            IsLimited = PropIsLimited
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ' Turning the limit on is refused while the grid already holds more cells than
                ' allowed; turning it off is not checked.
                If (PropRows * PropCols) > LimitedVersionCellsCount Then Err.Raise(30015, , "(Rows X Cols) must be lesser than or equal to (30000 X 100) for Limited version.")
            End If
            PropIsLimited = value
        End Set
    End Property
    Public Overrides Property Sort() As wingridCAERPV1.FlexSortConstants
        Get
            Sort = wingridCAERPV1.FlexSortConstants.flexSortNone
            ' Sort can only be set; reading it raises error 394.
            Err.Raise(394, , "Property is write-only")
        End Get
        Set(ByVal value As wingridCAERPV1.FlexSortConstants)
            Let_Sort(value)
        End Set
    End Property
    ''' <summary>
    ''' Storing flexSortNone, or sorting with no active cell, only records the value; values outside
    ''' flexSortNone..flexSortDateDecending raise error 380.
    ''' </summary>
    Private Sub Let_Sort(ByVal value As wingridCAERPV1.FlexSortConstants)
        Select Case value
            Case wingridCAERPV1.FlexSortConstants.flexSortNone To wingridCAERPV1.FlexSortConstants.flexSortDateDecending
                VBFlexGridSort = value
                If VBFlexGridSort = wingridCAERPV1.FlexSortConstants.flexSortNone Then Exit Sub
                If VBFlexGridRow < 0 Or VBFlexGridRowSel < 0 Or VBFlexGridCol < 0 Or VBFlexGridColSel < 0 Then Exit Sub
                Dim SelRange As TSELRANGE
                GetSelRangeStruct(SelRange)

                Dim i As Integer
                ' Columns are sorted right to left, and since each merge sort is stable, the
                ' leftmost selected column ends up as the primary key with the columns to its
                ' right breaking ties. Example: selecting columns 1 to 2 sorts by column 2, then
                ' by column 1, so rows equal in column 1 stay in column-2 order.
                For i = SelRange.RightCol To SelRange.LeftCol Step -1
                    Select Case VBFlexGridSort
                        Case Is <> wingridCAERPV1.FlexSortConstants.flexSortCustom
                            ' A one-row selection sorts every row of the grid; a multi-row
                            ' selection sorts only rows toprow..BottomRow and leaves the rest in
                            ' place.
                            If VBFlexGridRow = VBFlexGridRowSel Then
                                MergeSortRec(0, PropRows - 1, i, VBFlexGridCells.rows, VBFlexGridSort)
                            Else
                                MergeSortRec(SelRange.toprow, SelRange.BottomRow, i, VBFlexGridCells.rows, VBFlexGridSort)
                            End If
                        Case Else
                            If VBFlexGridRow = VBFlexGridRowSel Then
                                BubbleSortIter(0, PropRows - 1, i, VBFlexGridCells.rows)
                            Else
                                BubbleSortIter(SelRange.toprow, SelRange.BottomRow, i, VBFlexGridCells.rows)
                            End If
                    End Select
                Next i
            Case Else
                Err.Raise(380)
        End Select
    End Sub
    Public Overrides Property Row() As Integer
        Get
            Row = VBFlexGridRow
        End Get
        Set(ByVal value As Integer)
            Let_Row(value)
        End Set
    End Property
    Public Overrides Property Col() As Integer
        Get
            Col = VBFlexGridCol
        End Get
        Set(ByVal value As Integer)
            Let_Col(value)
        End Set
    End Property
    Public Overrides Property RowSel() As Integer
        Get
            RowSel = VBFlexGridRowSel
        End Get
        Set(ByVal value As Integer)
            Let_RowSel(value)
        End Set
    End Property
    Public Overrides Property ColSel() As Integer
        Get
            ColSel = VBFlexGridColSel
        End Get
        Set(ByVal value As Integer)
            Let_ColSel(value)
        End Set
    End Property
    ''' <summary>
    ''' Setting RowPosition(i) to n moves row i to position n through Let_RowPosition; reading
    ''' raises error 394.
    ''' </summary>
    Public Overrides Property RowPosition(ByVal Index As Integer) As Integer
        Get
            RowPosition = 0
            Err.Raise(394, , "Property is write-only")
        End Get
        Set(ByVal value As Integer)
            Let_RowPosition(Index, value)
        End Set
    End Property
    Public Overrides Property ColPosition(ByVal Index As Integer) As Integer
        Get
            ColPosition = 0
            Err.Raise(394, , "Property is write-only")
        End Get
        Set(ByVal value As Integer)
            Let_ColPosition(Index, value)
        End Set
    End Property
    Public Overrides Property Text() As String
        Get
            Text = GetText()
        End Get
        Set(ByVal value As String)
            Let_Text(value)
        End Set
    End Property
    ''' <summary>
    ''' Returns the active cell's text, or an empty string when there is no active cell; a
    ''' never-written cell gives Nothing here rather than an empty string.
    ''' </summary>
    Private Function GetText() As String
        GetText = ""
        If VBFlexGridRow > -1 And VBFlexGridCol > -1 Then GetText = VBFlexGridCells.rows(VBFlexGridRow).cols(VBFlexGridCol).text
    End Function
    ''' <summary>
    ''' Raises 30009 or 30010 when there is no active cell. With flexFillRepeat the value goes into
    ''' each cell of the normalized selection, so a 2 by 3 selection receives six copies; with
    ''' flexFillSingle only the active cell changes.
    ''' </summary>
    Private Sub Let_Text(ByVal value As String)
        Dim SelRange As TSELRANGE
        Dim i As Integer, j As Integer

        If VBFlexGridRow < 0 Then
            Err.Raise(30009, , "Invalid Row value")
        ElseIf VBFlexGridCol < 0 Then
            Err.Raise(30010, , "Invalid Col value")
        End If

        If PropFillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle Then
            VBFlexGridCells.rows(VBFlexGridRow).cols(VBFlexGridCol).text = value
        ElseIf PropFillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat Then

            GetSelRangeStruct(SelRange)
            For i = SelRange.toprow To SelRange.BottomRow
                For j = SelRange.LeftCol To SelRange.RightCol
                    VBFlexGridCells.rows(i).cols(j).text = value
                Next j
            Next i
        End If

    End Sub
    Public Overrides Property Clip() As String
        Get
            Clip = GetClip()
        End Get
        Set(ByVal value As String)
            Let_Clip(value)
        End Set
    End Property
    ''' <summary>
    ''' Shadows hides the inherited Tag and Name; these values are kept only in PropTag and
    ''' PropName.
    ''' </summary>
    Public Shadows Property Tag() As String
        Get
            Tag = PropTag
        End Get
        Set(ByVal value As String)
            PropTag = value
        End Set
    End Property
    Public Shadows Property Name() As String
        Get
            Name = PropName
        End Get
        Set(ByVal value As String)
            PropName = value
        End Set
    End Property
    ''' <summary>
    ''' Raises error 7 without an active cell. Selected cells are joined with tabs between columns
    ''' and carriage returns between rows, with no trailing separator: a 2 by 2 selection of a, b,
    ''' c, d gives a, tab, b, CR, c, tab, d.
    ''' </summary>
    Private Function GetClip() As String

        Dim SelRange As TSELRANGE
        GetClip = ""
        If VBFlexGridRow < 0 Or VBFlexGridCol < 0 Then Err.Raise(7)
        Dim ClipStr As String
        Dim Colsep As String, Rowsep As String
        Dim i As Integer, j As Integer
        ClipStr = ""
        Colsep = GetColSeparator()
        Rowsep = GetRowSeparator()

        GetSelRangeStruct(SelRange)

        For i = SelRange.toprow To SelRange.BottomRow
            For j = SelRange.LeftCol To SelRange.RightCol
                ClipStr = ClipStr & VBFlexGridCells.rows(i).cols(j).text
                ' The partial text is flushed into the result once it grows past 1000 characters,
                ' so appends work on a short buffer; separators added after a flush still land in
                ' order.
                If Len(ClipStr) > 1000 Then
                    GetClip = GetClip & ClipStr
                    ClipStr = Nothing
                End If
                If j < SelRange.RightCol Then ClipStr = ClipStr & Colsep
            Next j
            If i < SelRange.BottomRow Then ClipStr = ClipStr & Rowsep
        Next i
        If Len(ClipStr) > 0 Then GetClip = GetClip & ClipStr
        Exit Function
    End Function
    ''' <summary>
    ''' Pastes text into the current selection from its top-left cell, splitting rows on CR and
    ''' columns on tab; pieces that fall below or right of the selection are dropped, and cells with
    ''' no matching piece keep their text.
    ''' </summary>
    Private Sub Let_Clip(ByVal value As String)
        Dim colsep As String, rowsep As String
        Dim currentrow As Integer, currentcol As Integer
        Dim lastrowpos As Integer, rowpos As Integer
        Dim lastcolpos As Integer, colpos As Integer
        Dim r As String
        Dim SelRange As TSELRANGE

        If VBFlexGridRow < 0 Then
            Err.Raise(30009, , "Invalid Row value")
        ElseIf VBFlexGridCol < 0 Then
            Err.Raise(30010, , "Invalid Col value")
        End If

        GetSelRangeStruct(SelRange) 'save the original selection

        colsep = GetColSeparator()
        rowsep = GetRowSeparator()

        ' Translate any occurrences of CR-LF to just CR.
        value = Replace(value, vbCrLf, vbCr)
        ' rowpos starts at 0, so the first search begins at character 1; each pass handles the
        ' text between the previous CR and the next one.
        Do
            rowpos = InStr(rowpos + 1, value, rowsep)
            If rowpos > 0 Then
                If (SelRange.toprow + currentrow) <= SelRange.BottomRow Then
                    ' Example: pasting a, tab, b, CR, c into a 2 by 2 selection at (0,0) writes a
                    ' and b into row 0 and c into row 1, leaving cell (1,1) unchanged.
                    r = Mid(value, lastrowpos + 1, rowpos - lastrowpos - 1)
                    With VBFlexGridCells.rows(SelRange.toprow + currentrow)
                        Do
                            ' colpos is 0 after the previous row finished, so each row's column
                            ' search also starts at character 1.
                            colpos = InStr(colpos + 1, r, colsep)
                            If colpos > 0 Then
                                If (SelRange.LeftCol + currentcol) <= SelRange.RightCol Then
                                    .cols(SelRange.LeftCol + currentcol).text = Mid(r, lastcolpos + 1, colpos - lastcolpos - 1)
                                End If
                            Else
                                If (SelRange.LeftCol + currentcol) <= SelRange.RightCol Then
                                    .cols(SelRange.LeftCol + currentcol).text = Mid(r, lastcolpos + 1)
                                End If
                            End If
                            lastcolpos = colpos
                            currentcol = currentcol + 1
                        Loop While colpos <> 0
                    End With
                End If
            Else
                ' With no further CR, the rest of the text, possibly empty, is the last row; text
                ' ending in CR therefore writes an empty string into the first cell of the next
                ' row when that row is inside the selection.
                If (SelRange.toprow + currentrow) <= SelRange.BottomRow Then

                    r = Mid(value, lastrowpos + 1)

                    With VBFlexGridCells.rows(SelRange.toprow + currentrow)
                        Do
                            colpos = InStr(colpos + 1, r, colsep)
                            If colpos > 0 Then
                                If (SelRange.LeftCol + currentcol) <= SelRange.RightCol Then
                                    .cols(SelRange.LeftCol + currentcol).text = Mid(r, lastcolpos + 1, colpos - lastcolpos - 1)
                                End If
                            Else
                                If (SelRange.LeftCol + currentcol) <= SelRange.RightCol Then
                                    .cols(SelRange.LeftCol + currentcol).text = Mid(r, lastcolpos + 1)
                                End If
                            End If
                            lastcolpos = colpos
                            currentcol = currentcol + 1
                        Loop While colpos <> 0
                    End With
                End If
            End If

            ' Column state is reset for the next row; the loop stops after the pass that found no
            ' CR.
            lastrowpos = rowpos
            lastcolpos = 0
            currentrow = currentrow + 1
            currentcol = 0
        Loop Until rowpos = 0
    End Sub
    ''' <summary>
    ''' Applies a masked cursor change: requested row and col are capped at the last index, then
    ''' only fields whose mask bit is set are written. A change of the active cell forces the masked
    ''' selection fields to be written too; otherwise they are written only when one of them
    ''' differs.
    ''' </summary>
    Private Sub SetRowColParams(ByRef RCP As TROWCOLPARAMS)
        Dim NewRow As Integer, NewCol As Integer
        Dim RowSelChange As Boolean, CellChanged As Boolean
        If (RCP.Mask And RCPM_ROW) = RCPM_ROW Then
            ' Only the upper bound is capped; the public setters reject negative values before
            ' calling.
            If RCP.row > PropRows - 1 Then RCP.row = PropRows - 1
            If VBFlexGridRow <> RCP.row Then CellChanged = True
        End If
        If (RCP.Mask And RCPM_COL) = RCPM_COL Then
            If RCP.col > PropCols - 1 Then RCP.col = PropCols - 1
            If VBFlexGridCol <> RCP.col Then CellChanged = True
        End If
        If CellChanged Then
            NewRow = IIf((RCP.Mask And RCPM_ROW) = RCPM_ROW, RCP.row, VBFlexGridRow)
            NewCol = IIf((RCP.Mask And RCPM_COL) = RCPM_COL, RCP.col, VBFlexGridCol)
        End If

        If Not CellChanged Then
            If (RCP.Mask And RCPM_ROWSEL) = RCPM_ROWSEL Then
                If VBFlexGridRowSel <> RCP.rowsel Then RowSelChange = True
            End If
            If (RCP.Mask And RCPM_COLSEL) = RCPM_COLSEL Then
                If VBFlexGridColSel <> RCP.colsel Then RowSelChange = True
            End If
        Else
            RowSelChange = True
        End If
        'now that we know if the active cell or rowsel changed during our procedure,
        'commit the temporary variables to the object on an individual basis.

        If RowSelChange Then
            'set the new values to the selection anchor variables, if changed otherwise
            'leave the selection the same.
            NewRow = IIf((RCP.Mask And RCPM_ROWSEL) = RCPM_ROWSEL, RCP.rowsel, VBFlexGridRowSel)
            NewCol = IIf((RCP.Mask And RCPM_COLSEL) = RCPM_COLSEL, RCP.colsel, VBFlexGridColSel)
        End If

        If CellChanged Then
            ' Example: Let_Row(3) with Row 1 and Col 2 writes Row 3, RowSel 3 and ColSel 2,
            ' collapsing the selection onto the new active cell.
            If (RCP.Mask And RCPM_ROW) = RCPM_ROW Then VBFlexGridRow = RCP.row
            If (RCP.Mask And RCPM_COL) = RCPM_COL Then VBFlexGridCol = RCP.col
        End If

        If RowSelChange Then
            If (RCP.Mask And RCPM_ROWSEL) = RCPM_ROWSEL Then VBFlexGridRowSel = RCP.rowsel
            If (RCP.Mask And RCPM_COLSEL) = RCPM_COLSEL Then VBFlexGridColSel = RCP.colsel
        End If
    End Sub

    '---- class event procedures __________________________________________________

    Private Sub InitializeGrid()
        ' Initialize properties.

        PropRows = 2
        PropCols = 2
        PropFillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillSingle
        ' The cell limit is on from the start, so a new grid refuses sizes above
        ' LimitedVersionCellsCount until IsLimited is set to False.
        PropIsLimited = True

        ' Initialize the control's data structures.
        InitFlexGridCells()
    End Sub
    Public Sub New()
        MyBase.New()

        ' After base construction the grid has 2 rows of 2 blank cells and its active cell at
        ' (0,0).
        InitializeGrid()
    End Sub
    ''' <summary>
    ''' Frees the cell arrays and sets all four cursor fields to -1 through EraseFlexGridCells with
    ''' its default argument.
    ''' </summary>
    Private Sub TerminateGrid()
        ' Erase the control's data structures.
        EraseFlexGridCells()
    End Sub
    ''' <summary>
    ''' Opens NumElements blank slots at StartIndex by growing the array and shifting later elements
    ''' up; StartIndex may equal the current length, which appends. Example: 5 rows, insert 1 at 2:
    ''' the array grows to 6, rows 2 to 4 move to 3 to 5 and slot 2 is cleared.
    ''' </summary>
    Private Sub InsertByPtr_TCOLS(ByRef pArray() As TCOLS, ByVal StartIndex As Integer, Optional ByVal NumElements As Integer = 1)
        Dim iLBound As Integer
        Dim HighBound As Integer

        If NumElements < 1 Then Exit Sub
        iLBound = LBound(pArray)
        ' VB.NET arrays start at 0, so HighBound is the element count.
        HighBound = UBound(pArray) - (iLBound - 1)

        ' Error 9 for a start outside 0..count.
        If StartIndex < iLBound Or StartIndex > HighBound Then Err.Raise(9)
        If StartIndex = HighBound Then
            ReDim Preserve pArray(0 To (HighBound - iLBound - 1) + NumElements)
            Exit Sub
        End If
        ' The array is grown before shifting, and Array.Copy handles a source and destination that
        ' overlap in the same array.
        ReDim Preserve pArray(0 To (HighBound - iLBound - 1) + NumElements)
        'shift the elements from StartIndex towards the end of the array, then blank the opened slots
        Array.Copy(pArray, StartIndex, pArray, StartIndex + NumElements, HighBound - StartIndex)
        ' Each opened slot becomes an empty TCOLS with no cell array; callers fill it with lset,
        ' as AddItem_Proc and Let_RowPosition do.
        Array.Clear(pArray, StartIndex, NumElements)



    End Sub
    ''' <summary>
    ''' Same steps as InsertByPtr_TCOLS for one row's cells; opened slots hold a cell whose text is
    ''' Nothing.
    ''' </summary>
    Private Sub InsertByPtr_TCELL(ByRef pArray() As TCELL, ByVal StartIndex As Integer, Optional ByVal NumElements As Integer = 1)
        Dim iLBound As Integer
        Dim HighBound As Integer

        If NumElements < 1 Then Exit Sub
        iLBound = LBound(pArray)
        HighBound = UBound(pArray) - (iLBound - 1)

        If StartIndex < iLBound Or StartIndex > HighBound Then Err.Raise(9)
        If StartIndex = HighBound Then
            ReDim Preserve pArray(0 To (HighBound - iLBound - 1) + NumElements)
            Exit Sub
        End If
        ReDim Preserve pArray(0 To (HighBound - iLBound - 1) + NumElements)
        'shift the elements from StartIndex towards the end of the array, then blank the opened slots
        Array.Copy(pArray, StartIndex, pArray, StartIndex + NumElements, HighBound - StartIndex)
        Array.Clear(pArray, StartIndex, NumElements)

    End Sub
    ''' <summary>
    ''' Removes NumElements rows from StartIndex, which must not run past the count. Example: 5
    ''' rows, delete 1 at 1: rows 2 to 4 move to 1 to 3 and the array shrinks to 4; deleting the
    ''' last row only shrinks the array.
    ''' </summary>
    Private Sub DeleteByPtr_TCOLS(ByRef pArray() As TCOLS, ByVal StartIndex As Integer, Optional ByVal NumElements As Integer = 1)
        Dim iLBound As Integer, HighBound As Integer

        If NumElements < 1 Then Exit Sub
        iLBound = LBound(pArray)
        HighBound = UBound(pArray) - (iLBound - 1)

        ' Error 9 when the block would run past the end.
        If StartIndex < iLBound Or (StartIndex + NumElements) > HighBound Then Err.Raise(9)
        If (StartIndex + NumElements) = HighBound Then 'then end of the element is at end of the array, so just redim to remove them
            ReDim Preserve pArray(0 To (HighBound - iLBound - NumElements - 1))
            Exit Sub
        End If
        'deleted element is within the elements of the array.
        'the tailing end of the array takes the place of the deleted elements. After this, simply
        'redim the array to reduce the memory taken by the old extraneous elements.
        Array.Copy(pArray, StartIndex + NumElements, pArray, StartIndex, HighBound - (StartIndex + NumElements))
        ReDim Preserve pArray(0 To ((HighBound - iLBound) - NumElements) - 1)


    End Sub
    ''' <summary>
    ''' Cell-array counterpart of DeleteByPtr_TCOLS, used by Let_ColPosition to take a cell out of a
    ''' row.
    ''' </summary>
    Private Sub DeleteByPtr_TCELL(ByRef pArray() As TCELL, ByVal StartIndex As Integer, Optional ByVal NumElements As Integer = 1)
        Dim iLBound As Integer, HighBound As Integer

        If NumElements < 1 Then Exit Sub
        iLBound = LBound(pArray)
        HighBound = UBound(pArray) - (iLBound - 1)

        If StartIndex < iLBound Or (StartIndex + NumElements) > HighBound Then Err.Raise(9)
        If (StartIndex + NumElements) = HighBound Then 'then end of the element is at end of the array, so just redim to remove them
            ReDim Preserve pArray(0 To (HighBound - iLBound - NumElements - 1))
            Exit Sub
        End If
        'deleted element is within the elements of the array.
        'the tailing end of the array takes the place of the deleted elements. After this, simply
        'redim the array to reduce the memory taken by the old extraneous elements.
        Array.Copy(pArray, StartIndex + NumElements, pArray, StartIndex, HighBound - (StartIndex + NumElements))
        ReDim Preserve pArray(0 To ((HighBound - iLBound) - NumElements) - 1)


    End Sub
#Region "pointer helper functions"

    ''' <summary>
    ''' Pins e only long enough to read its address, then frees the handle, so the number is the
    ''' address at that moment.
    ''' </summary>
    Public Function VarPtr(ByVal e As Object) As Integer
        Dim GCH As GCHandle = GCHandle.Alloc(e, GCHandleType.Pinned)
        Dim RetVal As Integer = GCH.AddrOfPinnedObject.ToInt32
        GCH.Free()
        Return RetVal
    End Function
#End Region
    Public Overrides Sub AddItem(ByVal Item As String)

        AddItem_Proc(Item)
    End Sub
    Public Overrides Sub AddItem(ByVal Item As String, ByVal Index As Object)
        AddItem_Proc(Item, Index)
    End Sub
    ''' <summary>
    ''' Inserts one row at Index, or appends when Index is omitted, then fills its cells from Item
    ''' split on tabs; Index must lie in 0..Rows, where Rows itself means append.
    ''' </summary>
    Private Sub AddItem_Proc(ByVal Item As String, Optional ByVal Index As Object = Nothing)
        Dim insertindex As Integer
        If IsNothing(Index) Then
            'append
            insertindex = PropRows
        Else

            Select Case VarType(Index)
                Case VariantType.Short, VariantType.Integer, VariantType.Byte
                    insertindex = CInt(Index)
                ' Floating and string indexes go through CInt, which rounds halves to even, so 2.5
                ' becomes 2; any other type raises error 13.
                Case VariantType.Single, VariantType.Double, VariantType.String
                    insertindex = CInt(Index)
                Case Else
                    Err.Raise(13)
            End Select
        End If
        If insertindex < 0 Or insertindex > PropRows Then
            Err.Raise(30002, , "Grid does not contain that row")
        ElseIf PropIsLimited And (PropRows * PropCols) >= LimitedVersionCellsCount Then
            Err.Raise(30010, , "(Rows X Cols) cannot exceed (30000 X 100) in Limited version.")
        Else
            ' An empty grid is rebuilt with one blank row through InitFlexGridCells, leaving the
            ' column cursor as it was; the range check allows only insertindex 0 here.
            If PropRows = 0 Then
                PropRows = 1
                InitFlexGridCells(1)
            Else

                PropRows = PropRows + 1
                ' PropRows is raised first, then a slot is opened and filled from the blank
                ' template so the new row has PropCols cells.
                InsertByPtr_TCOLS(VBFlexGridCells.rows, insertindex, 1)
                lset(VBFlexGridCells.rows(insertindex), VBFlexGridDefaultCols)
            End If
            Dim s As String, a() As String, count As Integer
            s = GetColSeparator()

            ' Example: with 2 columns, a, tab, b, tab, c fills the new row with a and b and drops
            ' c; an empty Item leaves the row blank.
            a = Split(Item, s)
            If Item = "" Then
                count = -1
            Else
                count = UBound(a)
            End If

            With VBFlexGridCells.rows(insertindex)
                Dim i As Integer
                If Not Item = "" Then
                    For i = 0 To count
                        If i < PropCols Then .cols(i).text = a(i)
                    Next
                End If
            End With
        End If
    End Sub
    Public Overrides Sub RemoveItem(ByVal Index As Integer)

        RemoveItem_Proc(Index)
    End Sub
    ''' <summary>
    ''' Deletes row Index but refuses to delete the only remaining row, then pulls Row and RowSel
    ''' back inside the grid. Example: 3 rows with Row 2, removing row 0 leaves 2 rows and moves Row
    ''' to 1.
    ''' </summary>
    Private Sub RemoveItem_Proc(ByVal Index As Integer)
        Dim r As TROWCOLPARAMS
        If Index < 0 Or Index > PropRows - 1 Then
            Err.Raise(30002, , "Grid does not contain that row")
        ElseIf Index = PropRows - 1 And PropRows = 1 Then
            Err.Raise(30015, , "Can not remove the only row")
        Else
            PropRows = PropRows - 1
            DeleteByPtr_TCOLS(VBFlexGridCells.rows, Index)


            'fix row and rowsel because they are out of bounds

            If VBFlexGridRow > PropRows - 1 Then
                r.Mask = r.Mask Or RCPM_ROW
                r.row = PropRows - 1
            End If
            If VBFlexGridRowSel > PropRows - 1 Then
                r.Mask = r.Mask Or RCPM_ROWSEL
                r.rowsel = PropRows - 1
            End If

            SetRowColParams(r)
        End If
    End Sub
    Public Overrides Sub Clear()

        Clear_Proc()
    End Sub
    ''' <summary>
    ''' Blanks every cell by copying the template over each row; row and column counts and the
    ''' cursor stay the same.
    ''' </summary>
    Private Sub Clear_Proc()
        Dim i As Integer
        For i = 0 To PropRows - 1
            lset(VBFlexGridCells.rows(i), VBFlexGridDefaultCols)
        Next i

    End Sub
    ''' <summary>
    ''' Reads as False and ignores writes.
    ''' </summary>
    Public Overrides Property Redraw() As Boolean
        Get
            Redraw = False
        End Get
        Set(ByVal value As Boolean)
            'this function does not apply to this control (at the moment)
        End Set
    End Property
    ''' <summary>
    ''' Setting Row also needs a valid current column, and it collapses the selection onto the new
    ''' active cell through SetRowColParams.
    ''' </summary>
    Private Sub Let_Row(ByVal value As Integer)
        Dim RCP As TROWCOLPARAMS
        If value < 0 Or value > PropRows - 1 Then
            Err.Raise(30009, , "Invalid Row value")
        End If
        If VBFlexGridCol < 0 Or VBFlexGridCol > PropCols - 1 Then

            Err.Raise(30010, , "Invalid Col value")
        End If
        RCP.Mask = (RCPM_ROW Or RCPM_ROWSEL Or RCPM_COLSEL)
        RCP.row = value
        RCP.rowsel = RCP.row
        RCP.colsel = VBFlexGridCol
        SetRowColParams(RCP)
    End Sub
    ''' <summary>
    ''' Mirror of Let_Row: needs a valid current row and collapses the selection onto the new active
    ''' cell.
    ''' </summary>
    Private Sub Let_Col(ByVal value As Integer)
        Dim RCP As TROWCOLPARAMS
        If VBFlexGridRow < 0 Or VBFlexGridRow > PropRows - 1 Then
            Err.Raise(30009, , "Invalid Row value")
        End If
        If value < 0 Or value > PropCols - 1 Then
            Err.Raise(30010, , "Invalid Col value")
        End If
        RCP.Mask = RCPM_COL Or RCPM_ROWSEL Or RCPM_COLSEL
        RCP.col = value
        RCP.rowsel = VBFlexGridRow
        RCP.colsel = RCP.col
        SetRowColParams(RCP)
    End Sub
    ''' <summary>
    ''' Moves only the selection extent; the active cell stays as anchor, so the selection spans the
    ''' rows between Row and the new RowSel.
    ''' </summary>
    Private Sub Let_RowSel(ByVal value As Integer)
        If value < 0 Or value > PropRows - 1 Then
            Err.Raise(30009, , "Invalid Row value")
        End If
        Dim RCP As TROWCOLPARAMS
        RCP.Mask = RCPM_ROWSEL
        RCP.rowsel = value
        SetRowColParams(RCP)
    End Sub
    Private Sub Let_ColSel(ByVal value As Integer)
        If value < 0 Or value > PropCols - 1 Then
            Err.Raise(30010, , "Invalid Col value")
        End If
        Dim RCP As TROWCOLPARAMS
        RCP.Mask = RCPM_COLSEL
        RCP.colsel = value
        SetRowColParams(RCP)
    End Sub
    Public Overrides Sub GetSelRange(ByRef row1 As Integer, ByRef Col1 As Integer, ByRef Row2 As Integer, ByRef col2 As Integer)
        GetSelRange_Proc(row1, Col1, Row2, col2)
    End Sub
    ''' <summary>
    ''' Reports the normalized rectangle, so row1 &lt;= Row2 and Col1 &lt;= col2 whichever way the
    ''' selection was made.
    ''' </summary>
    Private Sub GetSelRange_Proc(ByRef row1 As Integer, ByRef Col1 As Integer, ByRef Row2 As Integer, ByRef col2 As Integer)
        Dim SelRange As TSELRANGE
        GetSelRangeStruct(SelRange)
        row1 = SelRange.toprow
        Col1 = SelRange.LeftCol
        Row2 = SelRange.BottomRow
        col2 = SelRange.RightCol
    End Sub
    ''' <summary>
    ''' Moves row Index to position value, and the rows in between shift by one. Example: 5 rows,
    ''' moving 1 to 3 gives the order 0, 2, 3, 1, 4.
    ''' </summary>
    Private Sub Let_RowPosition(ByVal Index As Integer, ByVal value As Integer)
        Dim r As TCOLS
        If Index < 0 Or Index > PropRows - 1 Or (value < 0 Or value > PropRows - 1) Then
            Err.Raise(381, , "Subscript out of range")
        End If
        If Index = value Then Exit Sub

        'set aside the index row
        r = New TCOLS

        ' The row is copied out before deletion; after the delete the array has one row fewer, so
        ' value is at most its length and the insert then appends.
        lset(r, VBFlexGridCells.rows(Index))
        'remove the Index row
        DeleteByPtr_TCOLS(VBFlexGridCells.rows, Index)
        'add new insertion Index
        InsertByPtr_TCOLS(VBFlexGridCells.rows, value)
        'move the row back in
        lset(VBFlexGridCells.rows(value), r)
    End Sub
    ''' <summary>
    ''' Moves cell Index to position value in every row with the same delete and insert steps as
    ''' Let_RowPosition, so the columns in between shift by one.
    ''' </summary>
    Private Sub Let_ColPosition(ByVal Index As Integer, ByVal value As Integer)
        Dim lSwap As TCELL
        Dim row As Integer
        Dim rs() As TCOLS

        If Index < 0 Or Index > PropCols - 1 Or (value < 0 Or value > PropCols - 1) Then
            Err.Raise(381, , "Subscript out of range")
        End If
        If Index = value Then Exit Sub
        For row = 0 To PropRows - 1
            ' Arrays are reference types, so rs is the grid's own row array and edits made through
            ' it change the grid.
            rs = VBFlexGridCells.rows
            lSwap = rs(row).cols(Index)
            DeleteByPtr_TCELL(rs(row).cols, Index)
            InsertByPtr_TCELL(rs(row).cols, value)
            rs(row).cols(value) = lSwap
        Next row
    End Sub

    Private Sub Class_Terminate()
        TerminateGrid()
    End Sub


End Class
