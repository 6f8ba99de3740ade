Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

' Helpers of the data-entry grids: the repeating rows of a list, cells, colours, pick lists,
' the trial-balance tree, sorting and pasting, the undo buttons and the progress bars.
'
' A data-entry grid keeps per row: 0 the row id, 1 to 7 the cells, 8 the index, 9 "0" on an added
' row of a repeating list, 10 the cell controls, 11 the input columns ("," separated), 13 the
' next-row data, 14 the list category ("*" marks the counter of the index), 15 the validations,
' 20 flags.
Partial Module modTB

    '-------------------Start-----------------------------------
    'Purpose       : Adds a row to the repeating list below rowsel: the same row data, the index
    '                counter of the list one higher, empty cells
    '------------------End------------------------------------
    Public Sub addrow(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal RowHeight_dntSet As Byte = 0, Optional ByVal CopyRowId As Boolean = True, Optional ByVal AvoidRenumber As Boolean = False, Optional ByVal from_copypasterow As Boolean = False)
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim newrow As Integer
        Dim counter As String
        Dim nn As Integer
        newrow = rowsel + 1
        msfg1.AddItem("", newrow)
        If CopyRowId Then msfg1.set_TextMatrix(newrow, 0, msfg1.get_TextMatrix(rowsel, 0))
        For i = 8 To msfg1.Cols - 1
            msfg1.set_TextMatrix(newrow, i, msfg1.get_TextMatrix(rowsel, i))
        Next
        msfg1.set_TextMatrix(newrow, 9, "0")
        nn = InStr(1, Trim(msfg1.get_TextMatrix(rowsel, 14)), "*", CompareMethod.Binary)
        If nn > 0 Then
            counter = NextCounter(msfg1.get_TextMatrix(rowsel, 8), nn)
            msfg1.set_TextMatrix(newrow, 8, SetCounter(msfg1.get_TextMatrix(rowsel, 8), nn, counter))
            msfg1.set_TextMatrix(newrow, 13, setdatafornextFlexRow(Trim(msfg1.get_TextMatrix(rowsel, 13)), nn, counter, 0))
        End If
        If RowHeight_dntSet = 0 Then msfg1.set_RowHeight(newrow, rowheight)
        If Not AvoidRenumber And Not from_copypasterow Then renumber_flex_rows(msfg1, newrow, False)
        setflags_forfile_edit(False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "addrow", False, True)
    End Sub

    ' The index counter (the digits at position nn of the index, up to the next ".") plus one,
    ' two digits at least: "AB07.1" with nn 3 gives "08".
    Private Function NextCounter(ByVal indexstr As String, ByVal nn As Integer) As String
        Dim n As Integer
        n = CInt(Val(CounterAt(indexstr, nn))) + 1
        NextCounter = IIf(n < 10, "0" & n, CStr(n))
    End Function

    Private Function CounterAt(ByVal indexstr As String, ByVal nn As Integer) As String
        Dim e As Integer
        indexstr = Trim(indexstr)
        e = InStr(nn, indexstr, ".", CompareMethod.Binary)
        If e = 0 Then e = Len(indexstr) + 1
        CounterAt = Mid(indexstr, nn, e - nn)
    End Function

    Private Function SetCounter(ByVal indexstr As String, ByVal nn As Integer, ByVal counter As String) As String
        indexstr = Trim(indexstr)
        SetCounter = Mid(indexstr, 1, nn - 1) & counter & Mid(indexstr, nn + Len(CounterAt(indexstr, nn)))
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Numbers the index counters of the repeating list holding row from its first
    '                row on, so they run on without gaps after rows were added or removed;
    '                WithSlNo also renumbers the serial-number column of serial lists
    '------------------End------------------------------------
    Public Sub renumber_flex_rows(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, Optional ByVal WithSlNo As Boolean = False)
        On Error GoTo ErrHandler
        Dim first As Integer
        Dim r As Integer
        Dim categ As String
        Dim nn As Integer
        Dim n As Integer
        Dim counter As String
        If row < 0 Or row >= msfg1.Rows Then Exit Sub
        categ = msfg1.get_TextMatrix(row, 14)
        nn = InStr(1, Trim(categ), "*", CompareMethod.Binary)
        If Trim(categ) = "" Or nn = 0 Then Exit Sub
        first = row
        Do While first > 0 AndAlso msfg1.get_TextMatrix(first - 1, 14) = categ AndAlso Trim(msfg1.get_TextMatrix(first, 9)) = "0"
            first = first - 1
        Loop
        n = CInt(Val(CounterAt(msfg1.get_TextMatrix(first, 8), nn)))
        r = first + 1
        Do While r < msfg1.Rows AndAlso msfg1.get_TextMatrix(r, 14) = categ AndAlso Trim(msfg1.get_TextMatrix(r, 9)) = "0"
            n = n + 1
            counter = IIf(n < 10, "0" & n, CStr(n))
            msfg1.set_TextMatrix(r, 8, SetCounter(msfg1.get_TextMatrix(r, 8), nn, counter))
            msfg1.set_TextMatrix(r, 13, setdatafornextFlexRow(Trim(msfg1.get_TextMatrix(r - 1, 13)), nn, counter, 0))
            r = r + 1
        Loop
        If WithSlNo AndAlso InStr(1, UCase(msfg1.get_TextMatrix(first, 19)), "F") > 0 Then gen_SlNo(msfg1, categ, 1)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "renumber_flex_rows", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Removes the added list row at rowsel when all its input cells are empty and
    '                it is not the last row of its list (one empty row stays for new entries).
    '                AllRows does this for every such row of the grid.
    '------------------End------------------------------------
    Public Sub removeblankrow(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal AllRows As Boolean = False, Optional ByVal KeepCurrentRow As Boolean = False, Optional ByVal FirstCol As Integer = 0, Optional ByVal WithSlNo As Boolean = False)
        On Error GoTo ErrHandler
        Dim r As Integer
        Dim categ As String
        If AllRows Then
            For r = msfg1.Rows - 2 To 1 Step -1
                If Not (KeepCurrentRow And r = rowsel) Then RemoveIfBlankListRow(msfg1, r, FirstCol, WithSlNo)
            Next
        ElseIf rowsel >= 0 And rowsel < msfg1.Rows - 1 Then
            categ = msfg1.get_TextMatrix(rowsel, 14)
            RemoveIfBlankListRow(msfg1, rowsel, FirstCol, WithSlNo)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "removeblankrow", False, True)
    End Sub

    Private Sub RemoveIfBlankListRow(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal r As Integer, ByVal FirstCol As Integer, ByVal WithSlNo As Boolean)
        Dim categ As String
        If Trim(msfg1.get_TextMatrix(r, 9)) <> "0" Then Exit Sub
        categ = msfg1.get_TextMatrix(r, 14)
        ' The next row must belong to the same list, so the list keeps an empty row.
        If r + 1 > msfg1.Rows - 1 OrElse msfg1.get_TextMatrix(r + 1, 14) <> categ Then Exit Sub
        If Not RowInputsEmpty(msfg1, r, FirstCol) Then Exit Sub
        msfg1.RemoveItem(r)
        If r <= rowsel And rowsel > 0 Then rowsel = rowsel - 1
        renumber_flex_rows(msfg1, IIf(r < msfg1.Rows, r, r - 1), WithSlNo)
        setflags_forfile_edit(False)
    End Sub

    ' The input columns of a row (column 11, "," separated; any bracketed part dropped).
    Private Function InputCols(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal r As Integer) As List(Of Integer)
        Dim cols As New List(Of Integer)
        Dim s As String
        Dim p As String
        s = Trim(msfg1.get_TextMatrix(r, 11))
        If s = "" Or s = "-" Then Return cols
        For Each p In Split(s, ",")
            p = Trim(p)
            If InStr(p, "[") > 0 Then p = Trim(Left(p, InStr(p, "[") - 1))
            If IsNumeric(p) AndAlso Val(p) < msfg1.Cols AndAlso Not cols.Contains(CInt(Val(p))) Then cols.Add(CInt(Val(p)))
        Next
        Return cols
    End Function

    Private Function RowInputsEmpty(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal r As Integer, Optional ByVal FirstCol As Integer = 0) As Boolean
        Dim c As Integer
        Dim txt As String
        For Each c In InputCols(msfg1, r)
            If c >= FirstCol Then
                txt = Trim(msfg1.get_TextMatrix(r, c))
                ' A list label keeps its text up to ":"; only what follows is the entry.
                If c = 1 AndAlso InStr(txt, ":") > 0 Then txt = Trim(Mid(txt, InStr(txt, ":") + 1))
                If txt <> "" Then Return False
            End If
        Next
        Return True
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Marks the rows whose input cells are all empty with the empty indicator in
    '                column 20, and clears the mark of rows that have an entry
    '------------------End------------------------------------
    Public Sub checkForEmptyRows(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal OnlyListRows As Boolean = False)
        On Error GoTo ErrHandler
        Dim r As Integer
        Dim flags As String
        For r = 1 To msfg.Rows - 1
            If InputCols(msfg, r).Count > 0 AndAlso (Not OnlyListRows OrElse Trim(msfg.get_TextMatrix(r, 9)) = "0") Then
                flags = Replace(msfg.get_TextMatrix(r, 20), emptyIndicator, "")
                If RowInputsEmpty(msfg, r) Then flags = flags & emptyIndicator
                msfg.set_TextMatrix(r, 20, flags)
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "checkForEmptyRows", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Empties every input cell of a sub-window grid; RemoveAddedRows also drops its
    '                added list rows
    '------------------End------------------------------------
    Public Sub erasesubwindowinputs(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal RemoveAddedRows As Boolean = False)
        On Error GoTo ErrHandler
        Dim r As Integer
        Dim c As Integer
        Dim txt As String
        For r = msfg.Rows - 1 To 1 Step -1
            If RemoveAddedRows AndAlso Trim(msfg.get_TextMatrix(r, 9)) = "0" AndAlso r < msfg.Rows - 1 AndAlso msfg.get_TextMatrix(r + 1, 14) = msfg.get_TextMatrix(r, 14) Then
                msfg.RemoveItem(r)
            Else
                For Each c In InputCols(msfg, r)
                    txt = msfg.get_TextMatrix(r, c)
                    If c = 1 AndAlso InStr(txt, ":") > 0 Then
                        msfg.set_TextMatrix(r, c, Left(txt, InStr(txt, ":")))
                    Else
                        msfg.set_TextMatrix(r, c, "")
                    End If
                Next
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "erasesubwindowinputs", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Moves the grid's current cell to (row, col), brings it into view and gives
    '                the grid the focus; the input box is hidden for an output cell
    '------------------End------------------------------------
    Public Sub focusinputcell(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal txtinput As TextBox, ByVal row As Integer, ByVal col As Integer, Optional ByVal IsOutputCell As Boolean = False)
        On Error GoTo ErrHandler
        If row < 0 Or row >= msfg1.Rows Or col < 0 Or col >= msfg1.Cols Then Exit Sub
        no_rwcl_chg = 1
        msfg1.Row = row
        msfg1.Col = col
        no_rwcl_chg = 0
        rowsel = row
        colsel = col
        If Not msfg1.RowIsVisible(row) Then msfg1.TopRow = row
        If IsOutputCell AndAlso Not txtinput Is Nothing Then txtinput.Visible = False
        If msfg1.Visible AndAlso msfg1.CanFocus Then msfg1.Focus()
        Exit Sub
ErrHandler:
        no_rwcl_chg = 0
        msglog(Err.Description & Space(10) & "focusinputcell", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : A list cell (format L or W) whose column has the P control takes typed text:
    '                its format is then given as free text ("A")
    'Outputs       : True when the cell was made editable
    '------------------End------------------------------------
    Public Function CheckAndChangeLockedCellToEdit(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef cellformat As String, ByVal row As Integer, ByVal col As Integer) As Boolean
        On Error GoTo ErrHandler
        Dim f As String
        CheckAndChangeLockedCellToEdit = False
        f = UCase(Left(Trim(cellformat), 1))
        If f = "L" Or f = "W" Then
            If ThisColHasControl(msfg1.get_TextMatrix(row, 10), "P", col, "", False) Then
                cellformat = "A" & Mid(Trim(cellformat), 2)
                CheckAndChangeLockedCellToEdit = True
            End If
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckAndChangeLockedCellToEdit", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Colours cell (row, col) by its kind: the input colour of an input-and-output
    '                cell, its output colour otherwise; another cell takes CellColor (OLE colour)
    '                when given. RangeLastRow extends the colouring down to that row.
    '------------------End------------------------------------
    Public Sub setIOCellColor(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByVal col As Integer, Optional ByVal RangeLastRow As Integer = -1, Optional ByVal CellColor As String = "", Optional ByVal coltocheck As String = "", Optional ByVal jsoninfo As String = "")
        On Error GoTo ErrHandler
        Dim iostr As String = ""
        Dim oldrow As Integer
        Dim oldcol As Integer
        If col < 0 Or col >= msfg1.Cols Or row < 0 Or row >= msfg1.Rows Then Exit Sub
        oldrow = msfg1.Row
        oldcol = msfg1.Col
        no_rwcl_chg = 1
        msfg1.Row = row
        msfg1.Col = col
        If RangeLastRow > row Then msfg1.RowSel = RangeLastRow
        If IsIOCell(msfg1, row, col, iostr) Then
            msfg1.CellBackColor = ColorTranslator.FromOle(IIf(UCase(Trim(iostr)) = "I", IOColorI, IOColorO))
        ElseIf Val(CellColor) <> 0 Then
            msfg1.CellBackColor = ColorTranslator.FromOle(CInt(Val(CellColor)))
        End If
        msfg1.Row = oldrow
        msfg1.Col = oldcol
        no_rwcl_chg = 0
        Exit Sub
ErrHandler:
        no_rwcl_chg = 0
        msglog(Err.Description & Space(10) & "setIOCellColor", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : For a list cell whose text is "label: value", keeps the label of the cell
    '                and gives back only the value in listtext (SetCell also writes the cell as
    '                "label: value")
    '------------------End------------------------------------
    Public Sub SeparateValueFromFieldname(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal col As Integer, ByRef listtext As String, Optional ByVal SetCell As Boolean = False)
        On Error GoTo ErrHandler
        Dim label As String
        label = msfg1.get_TextMatrix(rowsel, col)
        If InStr(label, ":") > 0 Then label = Left(label, InStr(label, ":")) Else label = ""
        If InStr(listtext, ":") > 0 Then listtext = Trim(Mid(listtext, InStr(listtext, ":") + 1))
        If SetCell AndAlso label <> "" Then msfg1.set_TextMatrix(rowsel, col, label & " " & listtext)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SeparateValueFromFieldname", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : After the formulas ran, shows the hidden rows from hstart to hend that now
    '                hold a value; with HideRowEmpty hides the empty ones (SecondHideReqd then
    '                tells that rows were hidden). Rows folded away stay hidden unless
    '                DoFoldedRowsAlso.
    '------------------End------------------------------------
    Public Sub showrowswhilefromulaprocess(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal hstart As Integer, ByVal hend As Integer, Optional ByVal HideRowEmpty As Boolean = False, Optional ByRef SecondHideReqd As Boolean = False, Optional ByVal DoFoldedRowsAlso As Boolean = False)
        On Error GoTo ErrHandler
        Dim r As Integer
        Dim c As Integer
        Dim hasvalue As Boolean
        If hstart < 0 Then hstart = 0
        If hend > msfg1.Rows - 1 Then hend = msfg1.Rows - 1
        For r = hstart To hend
            hasvalue = False
            For c = 1 To Math.Min(7, msfg1.Cols - 1)
                If Trim(msfg1.get_TextMatrix(r, c)) <> "" AndAlso Trim(msfg1.get_TextMatrix(r, c)) <> "0" Then
                    hasvalue = True
                    Exit For
                End If
            Next
            If hasvalue Then
                If msfg1.get_RowHeight(r) = 0 AndAlso (DoFoldedRowsAlso OrElse InStr(1, msfg1.get_TextMatrix(r, 20), "±FOLD±") = 0) Then msfg1.set_RowHeight(r, rowheight)
            ElseIf HideRowEmpty AndAlso msfg1.get_RowHeight(r) > 0 AndAlso InputCols(msfg1, r).Count = 0 Then
                msfg1.set_RowHeight(r, 0)
                SecondHideReqd = True
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "showrowswhilefromulaprocess", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Fills the pick list of cell (row, col) from the list items in rs: the items
    '                of the row's category (column 14) for the assessment year, those beginning
    '                with SearchText when it is given
    '------------------End------------------------------------
    Public Sub selectfromlist(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal SearchText As String = "", Optional ByRef lst As Object = Nothing, Optional ByVal rs As ADODB.Recordset = Nothing, Optional ByVal row As Integer = -1, Optional ByVal col As Integer = -1, Optional ByVal ForCheckOnly As Boolean = False, Optional ByVal FromYrch As Boolean = False, Optional ByVal b3 As Boolean = False, Optional ByVal b4 As Boolean = False)
        On Error GoTo ErrHandler
        Dim categ As String
        Dim item As String
        Dim fromyr As Double
        Dim toyr As Double
        Dim hascateg As Boolean
        Dim hasyears As Boolean
        If lst Is Nothing Or rs Is Nothing Then Exit Sub
        If row = -1 Then row = rowsel
        lst.Items.Clear()
        If rs.State <> ADODB.ObjectStateEnum.adStateOpen Then Exit Sub
        If rs.EOF And rs.BOF Then Exit Sub
        hascateg = FieldExists(rs, "category")
        hasyears = FieldExists(rs, "From_Year")
        ' The list items of a sub-list are already those of the main field (mainfieldname).
        If hascateg AndAlso Not FieldExists(rs, "mainfieldname") Then categ = UCase(Trim(msfg1.get_TextMatrix(row, 14))) Else categ = ""
        If InStr(SearchText, ":") > 0 Then SearchText = Trim(Mid(SearchText, InStr(SearchText, ":") + 1))
        rs.MoveFirst()
        Do While Not rs.EOF
            If categ = "" OrElse UCase(Trim(Encrypt(NzStr(rs.Fields("category").Value), 1))) = categ Then
                If hasyears Then
                    fromyr = Val(NzStr(rs.Fields("From_Year").Value))
                    toyr = Val(NzStr(rs.Fields("To_Year").Value))
                Else
                    fromyr = 0 : toyr = 0
                End If
                If (fromyr = 0 Or fromyr <= ay_First_part) And (toyr = 0 Or toyr >= ay_First_part) Then
                    item = Trim(Encrypt(NzStr(rs.Fields("fieldname").Value), 1))
                    If item <> "" AndAlso (Trim(SearchText) = "" OrElse UCase(item) Like UCase(Trim(SearchText)) & "*") Then
                        If Not lst.Items.Contains(item) Then lst.Items.Add(item)
                    End If
                End If
            End If
            rs.MoveNext()
        Loop
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "selectfromlist", False, True)
    End Sub

    Private Function FieldExists(ByVal rs As ADODB.Recordset, ByVal name As String) As Boolean
        Dim i As Integer
        For i = 0 To rs.Fields.Count - 1
            If UCase(rs.Fields(i).Name) = UCase(name) Then Return True
        Next
        Return False
    End Function

    Private Function NzStr(ByVal v As Object) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        Return CStr(v)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : The arguments of a str_cut: rows of name (column 0) and value (column 1) for
    '                "Type", "Seperator", "IgStrtvar" (start of a part where the separator does
    '                not cut) and "IgEndvar" (its end)
    '------------------End------------------------------------
    Public Function form_SepCutArgArr(ByVal CutType As String, ByVal Seperator As String, ByVal IgStrtvar As String, ByVal IgEndvar As String) As String(,)
        Dim args(3, 1) As String
        args(0, 0) = "Type" : args(0, 1) = CutType
        args(1, 0) = "Seperator" : args(1, 1) = Seperator
        args(2, 0) = "IgStrtvar" : args(2, 1) = IgStrtvar
        args(3, 0) = "IgEndvar" : args(3, 1) = IgEndvar
        Return args
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Draws the tree of the trial balance from row StartRow (only that row with
    '                SingleRow): column 3 three spaces per level of the index (column 11) and the
    '                mark ("+ " for a folded group, "- " otherwise), column 6 the mark and the name
    '                (column 4). Level limits the drawing to rows of that depth or less (0 all).
    '------------------End------------------------------------
    Public Sub UpdateTreeView(ByVal msfgTB As AxwingridCAERPV1.Axwingrid, ByVal StartRow As Integer, Optional ByVal Level As Integer = 0, Optional ByVal SingleRow As Boolean = False)
        On Error GoTo ErrHandler
        Dim r As Integer
        Dim lastrow As Integer
        Dim idx As String
        Dim depth As Integer
        Dim mark As String
        If StartRow < 0 Then StartRow = 0
        lastrow = IIf(SingleRow, StartRow, msfgTB.Rows - 1)
        For r = StartRow To Math.Min(lastrow, msfgTB.Rows - 1)
            idx = Trim(msfgTB.get_TextMatrix(r, 11))
            If IsNormalIndex(idx) Then
                depth = Len(idx) - Len(Replace(idx, ".", ""))
                If Level = 0 Or depth <= Level Then
                    mark = "- "
                    If r + 1 < msfgTB.Rows AndAlso Left(Trim(msfgTB.get_TextMatrix(r + 1, 11)), Len(idx) + 1) = idx & "." AndAlso msfgTB.get_RowHeight(r + 1) = 0 Then mark = "+ "
                    msfgTB.set_TextMatrix(r, 3, Space(3 * depth) & mark)
                    msfgTB.set_TextMatrix(r, 6, msfgTB.get_TextMatrix(r, 3) & Trim(msfgTB.get_TextMatrix(r, 4)))
                End If
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "UpdateTreeView", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Sorts rows RowFrom to EndRow of a grid on several columns: SortKeys is
    '                "col#how,col#how,..." (how a FlexSortConstants value), the first the main
    '                key; IndexKey in the same form breaks ties. HeadRow is the heading row kept
    '                above them.
    '------------------End------------------------------------
    Public Sub Sort_GridData(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal HeadRow As Integer, ByVal RowFrom As Integer, ByVal EndRow As Integer, ByVal SortKeys As String, Optional ByVal IndexKey As String = "")
        On Error GoTo ErrHandler
        Dim keys As New List(Of String)
        Dim k As String
        Dim i As Integer
        Dim parts() As String
        If RowFrom <= HeadRow Then RowFrom = HeadRow + 1
        If EndRow > msfg.Rows - 1 Then EndRow = msfg.Rows - 1
        If EndRow <= RowFrom Then Exit Sub
        For Each k In Split(SortKeys & "," & IndexKey, ",")
            If Trim(k) <> "" Then keys.Add(Trim(k))
        Next
        ' The grid's sort keeps equal rows in order, so sorting from the last key to the first
        ' leaves the first key deciding.
        For i = keys.Count - 1 To 0 Step -1
            parts = Split(keys(i), "#")
            msfg.Row = RowFrom
            msfg.RowSel = EndRow
            msfg.Col = CInt(Val(parts(0)))
            msfg.ColSel = CInt(Val(parts(0)))
            If UBound(parts) >= 1 Then msfg.Sort = CInt(Val(parts(1))) Else msfg.Sort = wingridCAERPV1.FlexSortConstants.flexSortGenericAscending
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Sort_GridData", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Adds copied text (lines of tab-separated cells) to the end of a grid, one
    '                row a line; MaxCols (-1 all) limits the columns taken, AddCols widens the
    '                grid for longer lines. StartRow and StartCol say where the copy began in
    '                the sheet xlSH and are kept in the grid's Tag.
    '------------------End------------------------------------
    Public Sub CopyFrmClipboardToGrd(ByVal ClipText As String, ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal xlSH As Object = Nothing, Optional ByVal MaxCols As Integer = -1, Optional ByVal StartRow As Integer = 1, Optional ByVal StartCol As Integer = 1, Optional ByVal AddCols As Boolean = True)
        On Error GoTo ErrHandler
        Dim lines() As String
        Dim cells() As String
        Dim i As Integer
        Dim c As Integer
        Dim r As Integer
        Dim n As Integer
        If ClipText Is Nothing OrElse ClipText = "" Then Exit Sub
        ClipText = Replace(Replace(ClipText, vbCrLf, vbLf), vbCr, vbLf)
        lines = Split(ClipText, vbLf)
        n = UBound(lines)
        If n >= 0 AndAlso lines(n) = "" Then n = n - 1
        For i = 0 To n
            cells = Split(lines(i), vbTab)
            If MaxCols > 0 AndAlso UBound(cells) >= MaxCols Then ReDim Preserve cells(MaxCols - 1)
            If AddCols AndAlso msfg.Cols < UBound(cells) + 1 Then msfg.Cols = UBound(cells) + 1
            msfg.Rows = msfg.Rows + 1
            r = msfg.Rows - 1
            For c = 0 To Math.Min(UBound(cells), msfg.Cols - 1)
                msfg.set_TextMatrix(r, c, cells(c))
            Next
        Next
        msfg.Tag = StartRow & "," & StartCol
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CopyFrmClipboardToGrd", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Takes the values of the sheet "INTER" of the workbook into the grid: its
    '                rows carry the row id in column 1 and the cell values after it; the items of
    '                idValueStr ("»"-separated "id«value") go to the rows of those ids. A value
    '                lands only in empty cells unless OverWrite. bAllErr tells of values that found
    '                no row.
    '------------------End------------------------------------
    Public Sub import_from_excel(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal txtinput As TextBox, ByVal pb As ProgressBar, ByVal idValueStr As String, ByVal lst As Object, ByRef bAllErr As Boolean, ByVal xlWB As Object, Optional ByVal OverWrite As Boolean = False, Optional ByVal TallyImport As Boolean = False)
        On Error GoTo ErrHandler
        Dim xlsh As Object
        Dim xr As Integer
        Dim r As Integer
        Dim c As Integer
        Dim rowid As String
        Dim cellval As String
        Dim item As String
        Dim lastrow As Integer
        xlsh = xlWB.Worksheets("INTER")
        lastrow = xlsh.UsedRange.Rows.Count
        If Not pb Is Nothing Then
            pb.Minimum = 0
            pb.Maximum = Math.Max(1, lastrow)
            pb.Value = 0
        End If
        For xr = 2 To lastrow
            rowid = Trim(CStr(xlsh.Cells(xr, 1).Value))
            If rowid <> "" Then
                r = FindRowId(msfg1, rowid)
                If r = -1 Then
                    bAllErr = True
                Else
                    For c = 1 To Math.Min(7, msfg1.Cols - 1)
                        cellval = Trim(CStr(xlsh.Cells(xr, c + 1).Value))
                        If cellval <> "" AndAlso (OverWrite OrElse Trim(msfg1.get_TextMatrix(r, c)) = "") AndAlso InputCols(msfg1, r).Contains(c) Then
                            msfg1.set_TextMatrix(r, c, cellval)
                        End If
                    Next
                End If
            End If
            If Not pb Is Nothing Then pb.Value = Math.Min(pb.Maximum, xr)
        Next
        ' "id«value" items for single cells, "»"-separated.
        For Each item In Split(Replace(idValueStr, "»", vbLf), vbLf)
            If InStr(item, "«") > 0 Then
                r = FindRowId(msfg1, Trim(Left(item, InStr(item, "«") - 1)))
                If r = -1 Then
                    bAllErr = True
                ElseIf InputCols(msfg1, r).Count > 0 Then
                    c = InputCols(msfg1, r)(0)
                    If OverWrite OrElse Trim(msfg1.get_TextMatrix(r, c)) = "" Then msfg1.set_TextMatrix(r, c, Trim(Mid(item, InStr(item, "«") + 1)))
                End If
            End If
        Next
        setflags_forfile_edit(False)
        Exit Sub
ErrHandler:
        bAllErr = True
        msglog(Err.Description & Space(10) & "import_from_excel", False, True)
    End Sub

    ' The row whose id (column 0) or index (column 8) is rowid, -1 if none.
    Private Function FindRowId(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rowid As String) As Integer
        Dim r As Integer
        For r = 1 To msfg1.Rows - 1
            If UCase(Trim(msfg1.get_TextMatrix(r, 0))) = UCase(rowid) OrElse Trim(msfg1.get_TextMatrix(r, 8)) = rowid Then Return r
        Next
        Return -1
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Double-click on the error list of a form: goes to the cell the error names,
    '                the row in the error list's row column (fourth from the end, after any "#")
    '------------------End------------------------------------
    Public Sub msfgerr_doubleclickevent(ByRef frm As Object, ByVal msfgxmlerr As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim grid As AxwingridCAERPV1.Axwingrid = Nothing
        Dim txt As String
        Dim r As Integer
        Dim cols As List(Of Integer)
        If msfgxmlerr.Row < 1 Or msfgxmlerr.Cols < 4 Then Exit Sub
        grid = FormGrid(frm)
        If grid Is Nothing Then Exit Sub
        txt = msfgxmlerr.get_TextMatrix(msfgxmlerr.Row, msfgxmlerr.Cols - 4)
        If InStr(txt, "#") > 0 Then txt = Mid(txt, InStr(txt, "#") + 1)
        r = CInt(Val(txt))
        If r < 1 Or r >= grid.Rows Then
            MsgBoxvb6("Error cell cannot be located. Please try yourself.", MsgBoxStyle.OkOnly, ProductTitle)
            Exit Sub
        End If
        cols = InputCols(grid, r)
        focusinputcell(grid, Nothing, r, IIf(cols.Count > 0, cols(0), 1), False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "msfgerr_doubleclickevent", False, True)
    End Sub

    ' The data-entry grid of a form: msfg1, msfg_fbt or msfg, the first it has.
    Private Function FormGrid(ByVal frm As Object) As AxwingridCAERPV1.Axwingrid
        For Each gridname As String In {"msfg1", "msfg_fbt", "msfg"}
            Try
                Return CType(CallByName(frm, gridname, CallType.Get), AxwingridCAERPV1.Axwingrid)
            Catch ex As Exception
            End Try
        Next
        Return Nothing
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Opens the sub-window of the main-grid row with index SWIndex (its last input
    '                column), as its menu item does
    '------------------End------------------------------------
    Public Function menu_sw_save(ByVal SWIndex As String, Optional ByRef frm As Object = Nothing, Optional ByVal b1 As Boolean = False, Optional ByVal b2 As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim r As Integer
        Dim cols As List(Of Integer)
        If Trim(SWIndex) = "" Then Exit Function
        r = searchforindex(frmmain.msfg1, Trim(SWIndex), 0, 1)
        If r <= 0 Then
            msglog("Index " & SWIndex & " not found" & Space(10) & "menu_sw_save", False, True)
            Exit Function
        End If
        cols = InputCols(frmmain.msfg1, r)
        rowsel = r
        colsel = IIf(cols.Count > 0, cols(cols.Count - 1), 1)
        rowselmain = rowsel
        colselmain = colsel
        frmmain.msfg1.Row = rowsel
        frmmain.msfg1.Col = colsel
        gotosubwindow(frmmain.msfg1)
        menu_sw_save = True
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "menu_sw_save", False, True)
    End Function

    '-------------------Start-----------------------------------
    'Purpose       : Moves a progress bar on by StepValue, back to the start once full, and shows
    '                the percentage in lblPercent when given
    '------------------End------------------------------------
    Public Sub IncrmtProgressBar(ByVal pb As ProgressBar, ByVal StepValue As Integer, Optional ByVal lblPercent As Label = Nothing)
        On Error GoTo ErrHandler
        If pb Is Nothing Then Exit Sub
        If pb.Value + StepValue <= pb.Maximum Then
            pb.Value = pb.Value + StepValue
        Else
            pb.Value = pb.Minimum
        End If
        If Not lblPercent Is Nothing AndAlso pb.Maximum > pb.Minimum Then
            lblPercent.Text = CInt((pb.Value - pb.Minimum) * 100 / (pb.Maximum - pb.Minimum)) & "%"
            lblPercent.Refresh()
        End If
        pb.Refresh()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "IncrmtProgressBar", False, True)
    End Sub

    Public Sub pBarIncrement(ByVal pb As ProgressBar, ByVal StepValue As Integer)
        IncrmtProgressBar(pb, StepValue, Nothing)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Empties the undo list (MDIItax.MsfgUndo) and, unless KeepButtons, switches
    '                off the undo and redo buttons of the form (and of ParentForm)
    '------------------End------------------------------------
    Public Sub ClearUndoGrid(ByRef frm As Object, Optional ByVal KeepButtons As Boolean = False, Optional ByVal ParentForm As Object = Nothing)
        On Error GoTo ErrHandler
        MDIItax.MsfgUndo.Rows = 0
        MDIItax.MsfgUndo.Tag = ""
        If Not KeepButtons Then
            UndoEnableDisable(frm, False, True)
            UndoEnableDisable(frm, False, False)
            If Not ParentForm Is Nothing Then
                UndoEnableDisable(ParentForm, False, True)
                UndoEnableDisable(ParentForm, False, False)
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ClearUndoGrid", False, True)
    End Sub

    '-------------------Start-----------------------------------
    'Purpose       : Switches the undo (ForUndo) or redo buttons of a form on or off: the toolbar
    '                items tagged UNDO/REDO and the ImgUndo/ImgRedo pictures
    '------------------End------------------------------------
    Public Sub UndoEnableDisable(ByRef frm As Object, ByVal EnableIt As Boolean, ByVal ForUndo As Boolean)
        On Error GoTo ErrHandler
        Dim tagname As String
        If frm Is Nothing Then Exit Sub
        tagname = IIf(ForUndo, "UNDO", "REDO")
        SetUndoControls(CType(frm, Control), tagname, EnableIt)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "UndoEnableDisable", False, True)
    End Sub

    Private Sub SetUndoControls(ByVal parent As Control, ByVal tagname As String, ByVal EnableIt As Boolean)
        Dim ctl As Control
        Dim item As ToolStripItem
        For Each ctl In parent.Controls
            If TypeOf ctl Is ToolStrip Then
                For Each item In CType(ctl, ToolStrip).Items
                    If UCase(CStr(item.Tag)) = tagname Then item.Enabled = EnableIt
                Next
            ElseIf UCase(ctl.Name) = "IMG" & tagname Then
                ctl.Enabled = EnableIt
            End If
            If ctl.HasChildren Then SetUndoControls(ctl, tagname, EnableIt)
        Next
    End Sub

End Module
