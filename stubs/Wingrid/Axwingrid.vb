' Stand-in for the flex-grid ActiveX control AxwingridCAERPV1.Axwingrid (no COM, no ActiveX here):
' a WinForms control that holds and paints a grid of text cells and raises the grid's events the
' way a VB6 flex grid does. Widths, heights and cell positions are in twips (15 to a pixel).
Imports System.ComponentModel
Imports System.Globalization
Imports wingridCAERPV1

Namespace AxwingridCAERPV1

    Public Class Axwingrid
        Inherits AxwingridBase
        Implements ISupportInitialize

        Private Const TPP As Integer = 15
        Private Const DefColWidth As Integer = 960
        Private Const GeneralAlign As Short = 9

        Private Class CellFmt
            Public ForeColor As Color
            Public BackColor As Color
            Public Font As Font
            Public Align As Short = -1
            Public Picture As String = ""
            Public PicAlign As Short
        End Class

        Private Class GridRow
            Public Text() As String
            Public Fmt() As CellFmt
            Public Height As Integer = -1
            Public Merge As Boolean
            Public MergeRange As String = ""
            Public Sub New(ByVal cols As Integer)
                ReDim Text(cols - 1)
            End Sub
        End Class

        Private Class GridCol
            Public Width As Integer = -1
            Public Align As Short = GeneralAlign
        End Class

        Private mRows As New List(Of GridRow)
        Private mCols As New List(Of GridCol)
        Private mFixedRows As Integer = 1
        Private mFixedCols As Integer = 1
        Private mRow, mCol, mRowSel, mColSel As Integer
        Private mTopRow As Integer = 1
        Private mLeftCol As Integer = 1
        Private mMouseX As Integer = -1
        Private mMouseY As Integer = -1
        Private mDragging As Boolean
        Private mInMoveEvents As Boolean
        Private mRedraw As Boolean = True
        Private mPaintPending As Boolean
        Private mLayoutDirty As Boolean = True
        Private mFillStyle As FlexFillStyleConstants
        Private mIsLimited As Boolean
        Private mSort As FlexSortConstants
        Private mScrollBars As ScrollBarsSettings = ScrollBarsSettings.wgBoth
        Private mFocusRect As FlexFocusRectConstants = FlexFocusRectConstants.flexFocusLight
        Private mHighLight As FlexHighLightConstants = FlexHighLightConstants.flexHighlightAlways
        Private mMergeCells As Integer
        Private mWordWrap As Boolean
        Private mRowHeightMin As Integer
        Private mDefRowHeight As Integer
        Private mGridLines As Integer = 1
        Private mGridLinesFixed As Integer = 1
        Private mMousePointer As Integer
        Private mBackSel As Color = SystemColors.Highlight
        Private mForeSel As Color = SystemColors.HighlightText
        Private mBackFixed As Color = SystemColors.Control
        Private mBackBkg As Color = SystemColors.AppWorkspace
        Private mGridColor As Color = Color.Silver
        Private mGridColorFixed As Color = Color.Gray
        Private mOcxState As AxHost.State
        Private WithEvents VBar As New VScrollBar
        Private WithEvents HBar As New HScrollBar
        Private mVBarOn, mHBarOn, mUpdatingBars As Boolean
        Private Shared ReadOnly Fonts As New Dictionary(Of String, Font)
        Private Shared ReadOnly Pics As New Dictionary(Of String, Image)

        Public Event ClickEvent As EventHandler
        Public Event DblClick As EventHandler
        Public Event Scroll As EventHandler
        Public Event LeaveCell As EventHandler
        Public Event EnterCell As EventHandler
        Public Event RowColChange As EventHandler
        Public Event SelChange As EventHandler
        Public Event MouseEnterEvent As EventHandler
        Public Event MouseLeaveEvent As EventHandler
        Public Event ContextMenuEvent As __wingrid_ContextMenuEventHandler
        Public Event BeforeUserResize As __wingrid_BeforeUserResizeEventHandler
        Public Event AfterUserResize As __wingrid_AfterUserResizeEventHandler
        Public Event BeforeRowColChange As __wingrid_BeforeRowColChangeEventHandler
        Public Event BeforeSelChange As __wingrid_BeforeSelChangeEventHandler
        Public Event Compare As __wingrid_CompareEventHandler
        Public Event PreviewKeyDownEvent As __wingrid_PreviewKeyDownEventHandler
        Public Event PreviewKeyUp As __wingrid_PreviewKeyUpEventHandler
        Public Event KeyDownEvent As __wingrid_KeyDownEventHandler
        Public Event KeyUpEvent As __wingrid_KeyUpEventHandler
        Public Event KeyPressEvent As __wingrid_KeyPressEventHandler
        Public Event BeforeMouseDown As __wingrid_BeforeMouseDownEventHandler
        Public Event MouseDownEvent As __wingrid_MouseDownEventHandler
        Public Event MouseMoveEvent As __wingrid_MouseMoveEventHandler
        Public Event MouseUpEvent As __wingrid_MouseUpEventHandler
        Public Event MouseWheelEvent As __wingrid_MouseWheelEventHandler
        Public Event OLECompleteDrag As __wingrid_OLECompleteDragEventHandler
        Public Event OLEDragDrop As __wingrid_OLEDragDropEventHandler
        Public Event OLEDragOver As __wingrid_OLEDragOverEventHandler
        Public Event OLEGiveFeedback As __wingrid_OLEGiveFeedbackEventHandler
        Public Event OLESetData As __wingrid_OLESetDataEventHandler
        Public Event OLEStartDrag As __wingrid_OLEStartDragEventHandler

        ' A new grid has 2 rows and 2 columns, the first of each fixed, and the current cell at (1, 1).
        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            MyBase.BackColor = SystemColors.Window
            MyBase.ForeColor = SystemColors.WindowText
            VBar.Visible = False
            HBar.Visible = False
            VBar.TabStop = False
            HBar.TabStop = False
            Controls.Add(VBar)
            Controls.Add(HBar)
            mDefRowHeight = (Font.Height + 4) * TPP
            SetSize(2, 2)
            mRow = 1 : mCol = 1 : mRowSel = 1 : mColSel = 1
        End Sub

        '---- designer --------------------------------------------------------------------------

        ' The saved state of the designers: a GridState (from the form's .resx) gives the grid its
        ' designed rows, columns and fixed rows and columns (no more fixed than there are), with
        ' the current cell at the first cell that is not fixed. Any other state is kept and not
        ' applied.
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property OcxState() As AxHost.State
            Get
                Return mOcxState
            End Get
            Set(ByVal value As AxHost.State)
                mOcxState = value
                Dim layout As GridState = TryCast(value, GridState)
                If layout Is Nothing Then Return
                SetSize(layout.Rows, layout.Cols)
                FixedRows = Math.Min(layout.FixedRows, layout.Rows)
                FixedCols = Math.Min(layout.FixedCols, layout.Cols)
                mRow = Math.Min(mFixedRows, mRows.Count - 1) : mRowSel = mRow : mTopRow = mFixedRows
                mCol = Math.Min(mFixedCols, mCols.Count - 1) : mColSel = mCol : mLeftCol = mFixedCols
                ClampCursor()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        '---- size and cells ----------------------------------------------------------------------

        Private Sub SetSize(ByVal nRows As Integer, ByVal nCols As Integer)
            If nCols <> mCols.Count Then
                Do While mCols.Count < nCols
                    mCols.Add(New GridCol)
                Loop
                If mCols.Count > nCols Then mCols.RemoveRange(nCols, mCols.Count - nCols)
                For Each gr In mRows
                    ReDim Preserve gr.Text(nCols - 1)
                    If gr.Fmt IsNot Nothing Then ReDim Preserve gr.Fmt(nCols - 1)
                Next
            End If
            Do While mRows.Count < nRows
                mRows.Add(New GridRow(nCols))
            Loop
            If mRows.Count > nRows Then mRows.RemoveRange(nRows, mRows.Count - nRows)
            mFixedRows = Math.Min(mFixedRows, nRows)
            mFixedCols = Math.Min(mFixedCols, nCols)
            ClampCursor()
            Changed(True)
        End Sub

        ' Keeps the current cell, the selection and the scroll position inside the grid.
        Private Sub ClampCursor()
            Dim nr As Integer = mRows.Count, nc As Integer = mCols.Count
            mRow = Math.Min(mRow, nr - 1) : mRowSel = Math.Min(mRowSel, nr - 1)
            mCol = Math.Min(mCol, nc - 1) : mColSel = Math.Min(mColSel, nc - 1)
            If mRow < 0 AndAlso nr > 0 Then mRow = Math.Min(mFixedRows, nr - 1) : mRowSel = mRow
            If mCol < 0 AndAlso nc > 0 Then mCol = Math.Min(mFixedCols, nc - 1) : mColSel = mCol
            mTopRow = Math.Max(mFixedRows, Math.Min(mTopRow, nr - 1))
            mLeftCol = Math.Max(mFixedCols, Math.Min(mLeftCol, nc - 1))
        End Sub

        Public Overridable Property Rows() As Integer
            Get
                Return mRows.Count
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then Err.Raise(30009, , "Invalid Row value")
                SetSize(value, mCols.Count)
            End Set
        End Property

        Public Overridable Property Cols() As Integer
            Get
                Return mCols.Count
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then Err.Raise(30010, , "Invalid Col value")
                SetSize(mRows.Count, value)
            End Set
        End Property

        Public Property FixedRows() As Integer
            Get
                Return mFixedRows
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then Err.Raise(30009, , "Invalid Row value")
                If value > mRows.Count Then SetSize(value, mCols.Count)
                mFixedRows = value
                ClampCursor()
                Changed(True)
            End Set
        End Property

        Public Property FixedCols() As Integer
            Get
                Return mFixedCols
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then Err.Raise(30010, , "Invalid Col value")
                If value > mCols.Count Then SetSize(mRows.Count, value)
                mFixedCols = value
                ClampCursor()
                Changed(True)
            End Set
        End Property

        Private Sub CheckCell(ByVal row As Integer, ByVal col As Integer)
            If row < 0 OrElse row >= mRows.Count OrElse col < 0 OrElse col >= mCols.Count Then Err.Raise(381, , "Subscript out of range")
        End Sub

        Public Overridable Property TextMatrix(ByVal row As Integer, ByVal col As Integer) As String
            Get
                CheckCell(row, col)
                Dim s As String = mRows(row).Text(col)
                If s Is Nothing Then Return ""
                Return s
            End Get
            Set(ByVal Value As String)
                CheckCell(row, col)
                mRows(row).Text(col) = Value
                Changed()
            End Set
        End Property

        ' The current cell's text; with FillStyle repeat, setting it fills the whole selection.
        ' Properties of the current cell or selection are hidden from the designer, so a control
        ' array's Load doesn't copy them.
        <Browsable(False)>
        Public Overrides Property Text() As String
            Get
                If mRows Is Nothing OrElse mRow < 0 OrElse mCol < 0 Then Return ""
                Return If(mRows(mRow).Text(mCol), "")
            End Get
            Set(ByVal value As String)
                If mRows Is Nothing Then Return
                Dim r1, c1, r2, c2 As Integer
                FillRange(r1, c1, r2, c2)
                For r As Integer = r1 To r2
                    For c As Integer = c1 To c2
                        mRows(r).Text(c) = value
                    Next
                Next
                Changed()
            End Set
        End Property

        ' The selection as text: cells split by Tab, rows by CR.
        <Browsable(False)>
        Public Overridable Property Clip() As String
            Get
                Dim r1, c1, r2, c2 As Integer
                SelRange(r1, c1, r2, c2)
                Dim sb As New System.Text.StringBuilder
                For r As Integer = r1 To r2
                    If r > r1 Then sb.Append(vbCr)
                    For c As Integer = c1 To c2
                        If c > c1 Then sb.Append(vbTab)
                        sb.Append(mRows(r).Text(c))
                    Next
                Next
                Return sb.ToString()
            End Get
            Set(ByVal value As String)
                Dim r1, c1, r2, c2 As Integer
                SelRange(r1, c1, r2, c2)
                Dim lines() As String = Split(value, vbCr)
                For i As Integer = 0 To Math.Min(lines.Length - 1, r2 - r1)
                    Dim cells() As String = Split(lines(i).TrimStart(ChrW(10)), vbTab)
                    For j As Integer = 0 To Math.Min(cells.Length - 1, c2 - c1)
                        mRows(r1 + i).Text(c1 + j) = cells(j)
                    Next
                Next
                Changed()
            End Set
        End Property

        ' Adds a row at the end, or before row Index; Tab separates the texts of its cells.
        Public Overridable Sub AddItem(ByVal Item As String)
            InsertRow(Item, mRows.Count)
        End Sub

        Public Overridable Sub AddItem(ByVal Item As String, ByVal Index As Object)
            If Index Is Nothing Then InsertRow(Item, mRows.Count) Else InsertRow(Item, CInt(Index))
        End Sub

        Private Sub InsertRow(ByVal Item As String, ByVal Index As Integer)
            If Index < 0 OrElse Index > mRows.Count Then Err.Raise(30002, , "Grid does not contain that row")
            Dim gr As New GridRow(mCols.Count)
            If Item <> "" Then
                Dim parts() As String = Split(Item, vbTab)
                For c As Integer = 0 To Math.Min(parts.Length, mCols.Count) - 1
                    gr.Text(c) = parts(c)
                Next
            End If
            mRows.Insert(Index, gr)
            ClampCursor()
            Changed(True)
        End Sub

        Public Overridable Sub RemoveItem(ByVal Index As Integer)
            If Index < 0 OrElse Index >= mRows.Count Then Err.Raise(30002, , "Grid does not contain that row")
            If mRows.Count = 1 Then Err.Raise(30015, , "Can not remove the only row")
            mRows.RemoveAt(Index)
            mFixedRows = Math.Min(mFixedRows, mRows.Count)
            ClampCursor()
            Changed(True)
        End Sub

        ' Empties every cell, fixed ones too, and drops cell formats and pictures; the size stays.
        Public Overridable Sub Clear()
            For Each gr In mRows
                Array.Clear(gr.Text, 0, gr.Text.Length)
                gr.Fmt = Nothing
            Next
            Changed()
        End Sub

        '---- current cell and selection ----------------------------------------------------------


        <Browsable(False)>
        Public Overridable Property Row() As Integer
            Get
                Return mRow
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= mRows.Count Then Err.Raise(30009, , "Invalid Row value")
                MoveTo(value, mCol, value, mCol)
            End Set
        End Property


        <Browsable(False)>
        Public Overridable Property Col() As Integer
            Get
                Return mCol
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= mCols.Count Then Err.Raise(30010, , "Invalid Col value")
                MoveTo(mRow, value, mRow, value)
            End Set
        End Property


        <Browsable(False)>
        Public Overridable Property RowSel() As Integer
            Get
                Return mRowSel
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= mRows.Count Then Err.Raise(30009, , "Invalid Row value")
                MoveTo(mRow, mCol, value, mColSel)
            End Set
        End Property


        <Browsable(False)>
        Public Overridable Property ColSel() As Integer
            Get
                Return mColSel
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= mCols.Count Then Err.Raise(30010, , "Invalid Col value")
                MoveTo(mRow, mCol, mRowSel, value)
            End Set
        End Property

        ' Moves the current cell and the selection end, raising the events of a flex grid.
        Private Sub MoveTo(ByVal r As Integer, ByVal c As Integer, ByVal rs As Integer, ByVal cs As Integer)
            Dim cellChange As Boolean = r <> mRow OrElse c <> mCol
            Dim selChange As Boolean = cellChange OrElse rs <> mRowSel OrElse cs <> mColSel
            If Not selChange Then Return
            ' A move made by the handlers of these events raises none of its own: the forms move
            ' the current cell inside them (the user list's SelChange) and would call themselves
            ' without end.
            If mInMoveEvents Then
                mRow = r : mCol = c : mRowSel = rs : mColSel = cs
                Changed()
                Return
            End If
            mInMoveEvents = True
            Try
                If cellChange Then
                    RaiseEvent BeforeRowColChange(Me, New __wingrid_BeforeRowColChangeEvent)
                    RaiseEvent LeaveCell(Me, EventArgs.Empty)
                End If
                RaiseEvent BeforeSelChange(Me, New __wingrid_BeforeSelChangeEvent)
                mRow = r : mCol = c : mRowSel = rs : mColSel = cs
                Changed()
                If cellChange Then
                    RaiseEvent EnterCell(Me, EventArgs.Empty)
                    RaiseEvent RowColChange(Me, EventArgs.Empty)
                End If
                RaiseEvent SelChange(Me, EventArgs.Empty)
            Finally
                mInMoveEvents = False
            End Try
        End Sub

        Private Sub SelRange(ByRef r1 As Integer, ByRef c1 As Integer, ByRef r2 As Integer, ByRef c2 As Integer)
            r1 = Math.Min(mRow, mRowSel) : r2 = Math.Max(mRow, mRowSel)
            c1 = Math.Min(mCol, mColSel) : c2 = Math.Max(mCol, mColSel)
        End Sub

        Public Overridable Sub GetSelRange(ByRef row1 As Integer, ByRef col1 As Integer, ByRef row2 As Integer, ByRef col2 As Integer)
            SelRange(row1, col1, row2, col2)
        End Sub

        ' The cells a Cell* property or Text writes to: the current cell, or the selection with
        ' FillStyle repeat.
        Private Sub FillRange(ByRef r1 As Integer, ByRef c1 As Integer, ByRef r2 As Integer, ByRef c2 As Integer)
            If mRow < 0 Then Err.Raise(30009, , "Invalid Row value")
            If mCol < 0 Then Err.Raise(30010, , "Invalid Col value")
            If mFillStyle = FlexFillStyleConstants.flexFillRepeat Then
                SelRange(r1, c1, r2, c2)
            Else
                r1 = mRow : r2 = mRow : c1 = mCol : c2 = mCol
            End If
        End Sub

        Public Overridable Property FillStyle() As FlexFillStyleConstants
            Get
                Return mFillStyle
            End Get
            Set(ByVal value As FlexFillStyleConstants)
                mFillStyle = value
            End Set
        End Property

        Public Overridable Property IsLimited() As Boolean
            Get
                Return mIsLimited
            End Get
            Set(ByVal value As Boolean)
                mIsLimited = value
            End Set
        End Property

        '---- rows and columns --------------------------------------------------------------------

        ' Index -1 sets every column. Width 0 hides the column; -1 gives back the default.
        Public Property ColWidth(ByVal Index As Integer) As Integer
            Get
                If Index < 0 OrElse Index >= mCols.Count Then Err.Raise(381, , "Subscript out of range")
                Dim w As Integer = mCols(Index).Width
                Return If(w < 0, DefColWidth, w)
            End Get
            Set(ByVal value As Integer)
                If Index = -1 Then
                    For Each gc In mCols
                        gc.Width = value
                    Next
                Else
                    If Index < 0 OrElse Index >= mCols.Count Then Err.Raise(381, , "Subscript out of range")
                    mCols(Index).Width = value
                End If
                Changed(True)
            End Set
        End Property

        ' Index -1 sets every row. Height 0 hides the row; -1 gives back the default.
        Public Property RowHeight(ByVal Index As Integer) As Integer
            Get
                If Index < 0 OrElse Index >= mRows.Count Then Err.Raise(381, , "Subscript out of range")
                Dim h As Integer = mRows(Index).Height
                If h < 0 Then h = mDefRowHeight
                Return If(h = 0, 0, Math.Max(h, mRowHeightMin))
            End Get
            Set(ByVal value As Integer)
                If Index = -1 Then
                    For Each gr In mRows
                        gr.Height = value
                    Next
                Else
                    If Index < 0 OrElse Index >= mRows.Count Then Err.Raise(381, , "Subscript out of range")
                    mRows(Index).Height = value
                End If
                Changed(True)
            End Set
        End Property

        Public Property RowHeightMin() As Integer
            Get
                Return mRowHeightMin
            End Get
            Set(ByVal value As Integer)
                mRowHeightMin = value
                Changed(True)
            End Set
        End Property

        Public Property ColAlignment(ByVal Index As Integer) As Short
            Get
                If Index < 0 OrElse Index >= mCols.Count Then Err.Raise(381, , "Subscript out of range")
                Return mCols(Index).Align
            End Get
            Set(ByVal value As Short)
                If Index = -1 Then
                    For Each gc In mCols
                        gc.Align = value
                    Next
                Else
                    If Index < 0 OrElse Index >= mCols.Count Then Err.Raise(381, , "Subscript out of range")
                    mCols(Index).Align = value
                End If
                Changed()
            End Set
        End Property

        ' Write-only: moves row Index, with its formats, to position value.
        Public Overridable Property RowPosition(ByVal Index As Integer) As Integer
            Get
                Err.Raise(394, , "Property is write-only")
                Return 0
            End Get
            Set(ByVal value As Integer)
                If Index < 0 OrElse Index >= mRows.Count OrElse value < 0 OrElse value >= mRows.Count Then Err.Raise(381, , "Subscript out of range")
                Dim gr As GridRow = mRows(Index)
                mRows.RemoveAt(Index)
                mRows.Insert(value, gr)
                Changed()
            End Set
        End Property

        ' Write-only: moves column Index, with its width, alignment and formats, to position value.
        Public Overridable Property ColPosition(ByVal Index As Integer) As Integer
            Get
                Err.Raise(394, , "Property is write-only")
                Return 0
            End Get
            Set(ByVal value As Integer)
                If Index < 0 OrElse Index >= mCols.Count OrElse value < 0 OrElse value >= mCols.Count Then Err.Raise(381, , "Subscript out of range")
                Dim gc As GridCol = mCols(Index)
                mCols.RemoveAt(Index)
                mCols.Insert(value, gc)
                For Each gr In mRows
                    MoveIn(gr.Text, Index, value)
                    If gr.Fmt IsNot Nothing Then MoveIn(gr.Fmt, Index, value)
                Next
                Changed(True)
            End Set
        End Property

        Private Shared Sub MoveIn(Of T)(ByVal a() As T, ByVal i As Integer, ByVal j As Integer)
            Dim x As T = a(i)
            If i < j Then Array.Copy(a, i + 1, a, i, j - i) Else Array.Copy(a, j, a, j + 1, i - j)
            a(j) = x
        End Sub

        ' Cells of a row that has MergeRow set (and MergeCells not 0) show as one when neighbours
        ' hold the same text; MergeRowRange "a-b" joins columns a to b of the row whatever they hold.
        Public Property MergeCells() As Integer
            Get
                Return mMergeCells
            End Get
            Set(ByVal value As Integer)
                mMergeCells = value
                Changed()
            End Set
        End Property

        Public Property MergeRow(ByVal Index As Integer) As Boolean
            Get
                If Index < 0 OrElse Index >= mRows.Count Then Err.Raise(381, , "Subscript out of range")
                Return mRows(Index).Merge
            End Get
            Set(ByVal value As Boolean)
                If Index < 0 OrElse Index >= mRows.Count Then Err.Raise(381, , "Subscript out of range")
                mRows(Index).Merge = value
                Changed()
            End Set
        End Property

        Public Property MergeRowRange(ByVal Index As Integer) As String
            Get
                If Index < 0 OrElse Index >= mRows.Count Then Err.Raise(381, , "Subscript out of range")
                Return mRows(Index).MergeRange
            End Get
            Set(ByVal value As String)
                If Index < 0 OrElse Index >= mRows.Count Then Err.Raise(381, , "Subscript out of range")
                mRows(Index).MergeRange = If(value, "")
                Changed()
            End Set
        End Property

        ' Sorting is done when the property is set: rows Row to RowSel (all scrolling rows when
        ' they are one row), keyed on columns Col to ColSel from left to right. Equal keys keep
        ' their order.
        <Browsable(False)>
        Public Overridable Property Sort() As FlexSortConstants
            Get
                Return mSort
            End Get
            Set(ByVal value As FlexSortConstants)
                mSort = value
                If value = FlexSortConstants.flexSortNone OrElse mRow < 0 OrElse mCol < 0 Then Return
                Dim r1, c1, r2, c2 As Integer
                SelRange(r1, c1, r2, c2)
                If r1 = r2 Then r1 = mFixedRows : r2 = mRows.Count - 1
                If r2 <= r1 Then Return
                Dim part As List(Of GridRow) = mRows.GetRange(r1, r2 - r1 + 1)
                Dim idx(part.Count - 1) As Integer
                For i As Integer = 0 To idx.Length - 1
                    idx(i) = i
                Next
                Array.Sort(idx, Function(a As Integer, b As Integer)
                                    Dim d As Integer = 0
                                    If value = FlexSortConstants.flexSortCustom Then
                                        Dim e As New __wingrid_CompareEvent(r1 + a, r1 + b, 0)
                                        RaiseEvent Compare(Me, e)
                                        d = e.cmp
                                    Else
                                        For c As Integer = c1 To c2
                                            d = CompareText(part(a).Text(c), part(b).Text(c), value)
                                            If d <> 0 Then Exit For
                                        Next
                                    End If
                                    If d = 0 Then d = a.CompareTo(b)
                                    Return d
                                End Function)
                For i As Integer = 0 To idx.Length - 1
                    mRows(r1 + i) = part(idx(i))
                Next
                Changed()
            End Set
        End Property

        Private Shared Function CompareText(ByVal x As String, ByVal y As String, ByVal how As FlexSortConstants) As Integer
            Dim d As Integer
            If x Is Nothing Then x = ""
            If y Is Nothing Then y = ""
            Select Case how
                Case FlexSortConstants.flexSortNumericAscending, FlexSortConstants.flexSortNumericDescending
                    d = NumOf(x).CompareTo(NumOf(y))
                Case FlexSortConstants.flexSortCurrencyAscending, FlexSortConstants.flexSortCurrencyDescending
                    Dim p, q As Decimal
                    Decimal.TryParse(x, NumberStyles.Any, CultureInfo.CurrentCulture, p)
                    Decimal.TryParse(y, NumberStyles.Any, CultureInfo.CurrentCulture, q)
                    d = p.CompareTo(q)
                Case FlexSortConstants.flexSortDateAscending, FlexSortConstants.flexSortDateDecending
                    Dim p, q As Date
                    Date.TryParse(x, p)
                    Date.TryParse(y, q)
                    d = p.CompareTo(q)
                Case FlexSortConstants.flexSortStringNoCaseAscending, FlexSortConstants.flexSortStringNoCaseDescending
                    d = String.Compare(x, y, StringComparison.CurrentCultureIgnoreCase)
                Case FlexSortConstants.flexSortStringAscending, FlexSortConstants.flexSortStringDescending
                    d = String.Compare(x, y, StringComparison.CurrentCulture)
                Case Else
                    ' Generic: as numbers when both are numbers, else as text.
                    Dim p, q As Double
                    If Double.TryParse(x, NumberStyles.Any, CultureInfo.CurrentCulture, p) AndAlso Double.TryParse(y, NumberStyles.Any, CultureInfo.CurrentCulture, q) Then
                        d = p.CompareTo(q)
                    Else
                        d = Math.Sign(String.CompareOrdinal(x, y))
                    End If
            End Select
            Select Case how
                Case FlexSortConstants.flexSortGenericDescending, FlexSortConstants.flexSortNumericDescending, FlexSortConstants.flexSortStringNoCaseDescending,
                     FlexSortConstants.flexSortStringDescending, FlexSortConstants.flexSortCurrencyDescending, FlexSortConstants.flexSortDateDecending,
                     FlexSortConstants.autoFlexSortDescending
                    d = -d
            End Select
            Return d
        End Function

        Private Shared Function NumOf(ByVal s As String) As Double
            Dim v As Double
            Double.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, v)
            Return v
        End Function

        '---- cell formats ------------------------------------------------------------------------

        Private Function FmtAt(ByVal r As Integer, ByVal c As Integer) As CellFmt
            If r < 0 OrElse c < 0 OrElse r >= mRows.Count OrElse c >= mCols.Count Then Return Nothing
            Dim f() As CellFmt = mRows(r).Fmt
            If f Is Nothing Then Return Nothing
            Return f(c)
        End Function

        Private Function NewFmt(ByVal r As Integer, ByVal c As Integer) As CellFmt
            Dim gr As GridRow = mRows(r)
            If gr.Fmt Is Nothing Then ReDim gr.Fmt(mCols.Count - 1)
            If gr.Fmt(c) Is Nothing Then gr.Fmt(c) = New CellFmt
            Return gr.Fmt(c)
        End Function

        ' Applies a change to the format of each cell FillRange names.
        Private Sub SetFmt(ByVal change As Action(Of CellFmt, Integer, Integer))
            Dim r1, c1, r2, c2 As Integer
            ' An empty grid has no cell to format (the file list formats its list, empty or not).
            If mRows.Count = 0 Or mCols.Count = 0 Then Return
            FillRange(r1, c1, r2, c2)
            For r As Integer = r1 To r2
                For c As Integer = c1 To c2
                    change(NewFmt(r, c), r, c)
                Next
            Next
            Changed()
        End Sub

        Private Function FontAt(ByVal r As Integer, ByVal c As Integer) As Font
            Dim f As CellFmt = FmtAt(r, c)
            If f IsNot Nothing AndAlso f.Font IsNot Nothing Then Return f.Font
            Return Font
        End Function

        ' Fonts are shared between cells through a cache.
        Private Shared Function FontOf(ByVal name As String, ByVal size As Single, ByVal style As FontStyle) As Font
            Dim key As String = name & "|" & size.ToString(CultureInfo.InvariantCulture) & "|" & CInt(style)
            Dim f As Font = Nothing
            If Not Fonts.TryGetValue(key, f) Then
                f = New Font(name, Math.Max(size, 1.0F), style)
                Fonts(key) = f
            End If
            Return f
        End Function

        Private Sub SetFontStyle(ByVal flag As FontStyle, ByVal value As Boolean)
            SetFmt(Sub(f, r, c)
                       Dim cur As Font = FontAt(r, c)
                       f.Font = FontOf(cur.Name, cur.Size, If(value, cur.Style Or flag, cur.Style And Not flag))
                   End Sub)
        End Sub


        <Browsable(False)>
        Public Property CellForeColor() As Color
            Get
                Dim f As CellFmt = FmtAt(mRow, mCol)
                If f Is Nothing OrElse f.ForeColor.IsEmpty Then Return ForeColor
                Return f.ForeColor
            End Get
            Set(ByVal value As Color)
                SetFmt(Sub(f, r, c) f.ForeColor = value)
            End Set
        End Property


        <Browsable(False)>
        Public Property CellBackColor() As Color
            Get
                Dim f As CellFmt = FmtAt(mRow, mCol)
                If f Is Nothing OrElse f.BackColor.IsEmpty Then Return BackColor
                Return f.BackColor
            End Get
            Set(ByVal value As Color)
                SetFmt(Sub(f, r, c) f.BackColor = value)
            End Set
        End Property


        <Browsable(False)>
        Public Property CellAlignment() As Short
            Get
                Dim f As CellFmt = FmtAt(mRow, mCol)
                If f IsNot Nothing AndAlso f.Align >= 0 Then Return f.Align
                If mCol < 0 Then Return GeneralAlign
                Return mCols(mCol).Align
            End Get
            Set(ByVal value As Short)
                SetFmt(Sub(f, r, c) f.Align = value)
            End Set
        End Property


        <Browsable(False)>
        Public Property CellFontBold() As Boolean
            Get
                Return FontAt(mRow, mCol).Bold
            End Get
            Set(ByVal value As Boolean)
                SetFontStyle(FontStyle.Bold, value)
            End Set
        End Property


        <Browsable(False)>
        Public Property CellFontItalic() As Boolean
            Get
                Return FontAt(mRow, mCol).Italic
            End Get
            Set(ByVal value As Boolean)
                SetFontStyle(FontStyle.Italic, value)
            End Set
        End Property


        <Browsable(False)>
        Public Property CellFontUnderline() As Boolean
            Get
                Return FontAt(mRow, mCol).Underline
            End Get
            Set(ByVal value As Boolean)
                SetFontStyle(FontStyle.Underline, value)
            End Set
        End Property


        <Browsable(False)>
        Public Property CellFontSize() As Single
            Get
                Return FontAt(mRow, mCol).SizeInPoints
            End Get
            Set(ByVal value As Single)
                SetFmt(Sub(f, r, c)
                           Dim cur As Font = FontAt(r, c)
                           f.Font = FontOf(cur.Name, value, cur.Style)
                       End Sub)
            End Set
        End Property


        <Browsable(False)>
        Public Property CellFontName() As String
            Get
                Return FontAt(mRow, mCol).Name
            End Get
            Set(ByVal value As String)
                SetFmt(Sub(f, r, c)
                           Dim cur As Font = FontAt(r, c)
                           f.Font = FontOf(value, cur.Size, cur.Style)
                       End Sub)
            End Set
        End Property

        ' A picture is named by its file, either plainly or as "%S%FileName%M%<file>%E%...".
        <Browsable(False)>
        Public Property CellPicture() As String
            Get
                Dim f As CellFmt = FmtAt(mRow, mCol)
                Return If(f Is Nothing, "", f.Picture)
            End Get
            Set(ByVal value As String)
                SetFmt(Sub(f, r, c) f.Picture = If(value, ""))
            End Set
        End Property


        <Browsable(False)>
        Public Property CellPictureAlignment() As Short
            Get
                Dim f As CellFmt = FmtAt(mRow, mCol)
                Return If(f Is Nothing, 0S, f.PicAlign)
            End Get
            Set(ByVal value As Short)
                SetFmt(Sub(f, r, c) f.PicAlign = value)
            End Set
        End Property

        ' Width in pixels of the current cell's picture as drawn, 0 when it has none.
        Public ReadOnly Property CellPictureWidth() As Integer
            Get
                Dim f As CellFmt = FmtAt(mRow, mCol)
                If f Is Nothing Then Return 0
                Dim img As Image = PicOf(f.Picture)
                If img Is Nothing Then Return 0
                Return PicSize(img, PxH(mRow)).Width
            End Get
        End Property

        Private Shared Function PicOf(ByVal spec As String) As Image
            If spec = "" Then Return Nothing
            Dim file As String = spec
            Dim i As Integer = spec.IndexOf("%S%FileName%M%", StringComparison.OrdinalIgnoreCase)
            If i >= 0 Then
                file = spec.Substring(i + 14)
                Dim j As Integer = file.IndexOf("%E%", StringComparison.Ordinal)
                If j >= 0 Then file = file.Substring(0, j)
            End If
            Dim img As Image = Nothing
            If Not Pics.TryGetValue(file, img) Then
                Try
                    Dim path As String = file
                    If Not IO.File.Exists(path) Then path = file.Replace("\"c, "/"c)
                    If IO.File.Exists(path) Then img = Image.FromFile(path)
                Catch
                End Try
                Pics(file) = img
            End If
            Return img
        End Function

        Private Shared Function PicSize(ByVal img As Image, ByVal maxH As Integer) As Size
            If img.Height <= maxH OrElse maxH <= 0 Then Return img.Size
            Return New Size(Math.Max(1, img.Width * maxH \ img.Height), maxH)
        End Function

        ' Only the fore colour (as an OLE colour) is read and written through Cell.
        Public Function get_Cell(ByVal Setting As FlexCellSettings, ByVal Row1 As Integer, ByVal Col1 As Integer, ByVal Row2 As Integer, ByVal Col2 As Integer) As Object
            CheckCell(Row1, Col1)
            Dim f As CellFmt = FmtAt(Row1, Col1)
            Return ColorTranslator.ToOle(If(f Is Nothing OrElse f.ForeColor.IsEmpty, ForeColor, f.ForeColor))
        End Function

        Public Sub let_Cell(ByVal Setting As FlexCellSettings, ByVal Row1 As Integer, ByVal Col1 As Integer, ByVal Row2 As Integer, ByVal Col2 As Integer, ByVal Value As Object)
            CheckCell(Row1, Col1)
            CheckCell(Row2, Col2)
            Dim clr As Color = ColorTranslator.FromOle(CInt(Value))
            For r As Integer = Math.Min(Row1, Row2) To Math.Max(Row1, Row2)
                For c As Integer = Math.Min(Col1, Col2) To Math.Max(Col1, Col2)
                    NewFmt(r, c).ForeColor = clr
                Next
            Next
            Changed()
        End Sub

        '---- look --------------------------------------------------------------------------------

        Public Overridable Property Redraw() As Boolean
            Get
                Return mRedraw
            End Get
            Set(ByVal value As Boolean)
                mRedraw = value
                If value Then
                    mPaintPending = False
                    Changed(True)
                End If
            End Set
        End Property

        Public Property CtlBackColor() As Color
            Get
                Return BackColor
            End Get
            Set(ByVal value As Color)
                BackColor = value
            End Set
        End Property

        Public Property BackColorSel() As Color
            Get
                Return mBackSel
            End Get
            Set(ByVal value As Color)
                mBackSel = value
                Changed()
            End Set
        End Property

        Public Property ForeColorSel() As Color
            Get
                Return mForeSel
            End Get
            Set(ByVal value As Color)
                mForeSel = value
                Changed()
            End Set
        End Property

        Public Property BackColorFixed() As Color
            Get
                Return mBackFixed
            End Get
            Set(ByVal value As Color)
                mBackFixed = value
                Changed()
            End Set
        End Property

        Public Property BackColorBkg() As Color
            Get
                Return mBackBkg
            End Get
            Set(ByVal value As Color)
                mBackBkg = value
                Changed()
            End Set
        End Property

        Public Property GridColor() As Color
            Get
                Return mGridColor
            End Get
            Set(ByVal value As Color)
                mGridColor = value
                Changed()
            End Set
        End Property

        Public Property GridColorFixed() As Color
            Get
                Return mGridColorFixed
            End Get
            Set(ByVal value As Color)
                mGridColorFixed = value
                Changed()
            End Set
        End Property

        ' 0 draws no lines between the cells.
        Public Property GridLines() As Integer
            Get
                Return mGridLines
            End Get
            Set(ByVal value As Integer)
                mGridLines = value
                Changed()
            End Set
        End Property

        Public Property GridLinesFixed() As Integer
            Get
                Return mGridLinesFixed
            End Get
            Set(ByVal value As Integer)
                mGridLinesFixed = value
                Changed()
            End Set
        End Property

        Public Property FocusRect() As FlexFocusRectConstants
            Get
                Return mFocusRect
            End Get
            Set(ByVal value As FlexFocusRectConstants)
                mFocusRect = value
                Changed()
            End Set
        End Property

        Public Property HighLight() As FlexHighLightConstants
            Get
                Return mHighLight
            End Get
            Set(ByVal value As FlexHighLightConstants)
                mHighLight = value
                Changed()
            End Set
        End Property

        Public Property WordWrap() As Boolean
            Get
                Return mWordWrap
            End Get
            Set(ByVal value As Boolean)
                mWordWrap = value
                Changed()
            End Set
        End Property

        Public Property ScrollBars() As ScrollBarsSettings
            Get
                Return mScrollBars
            End Get
            Set(ByVal value As ScrollBarsSettings)
                mScrollBars = value
                Changed(True)
            End Set
        End Property

        ' 2 is the crosshair; any other value the default pointer.
        Public Property MousePointer() As Integer
            Get
                Return mMousePointer
            End Get
            Set(ByVal value As Integer)
                mMousePointer = value
                Cursor = If(value = 2, Cursors.Cross, Cursors.Default)
            End Set
        End Property

        ' Shows the pointer of a .cur file over the grid; "" gives back the default one.
        Public Sub SetMouseIcon(ByVal FileName As String)
            Cursor = Cursors.Default
            If FileName = "" Then Return
            Try
                Dim path As String = FileName
                If Not IO.File.Exists(path) Then path = FileName.Replace("\"c, "/"c)
                Cursor = New Cursor(path)
            Catch
            End Try
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            mDefRowHeight = (Font.Height + 4) * TPP
            Changed(True)
            MyBase.OnFontChanged(e)
        End Sub

        ' Asks for a repaint (unless Redraw is off); layout also refits the scroll bars.
        Private Sub Changed(Optional ByVal layout As Boolean = False)
            If layout Then mLayoutDirty = True
            If mRedraw AndAlso Not mPaintPending AndAlso IsHandleCreated Then
                mPaintPending = True
                Invalidate()
            End If
        End Sub

        '---- geometry (pixels inside, twips outside) ---------------------------------------------

        Private Function PxH(ByVal r As Integer) As Integer
            Dim h As Integer = mRows(r).Height
            If h < 0 Then h = mDefRowHeight
            If h = 0 Then Return 0
            Return (Math.Max(h, mRowHeightMin) + TPP \ 2) \ TPP
        End Function

        Private Function PxW(ByVal c As Integer) As Integer
            Dim w As Integer = mCols(c).Width
            If w < 0 Then w = DefColWidth
            Return (w + TPP \ 2) \ TPP
        End Function

        Private Function DataArea() As Rectangle
            Return New Rectangle(0, 0, ClientSize.Width - If(mVBarOn, VBar.Width, 0), ClientSize.Height - If(mHBarOn, HBar.Height, 0))
        End Function

        ' The rows (or columns) in view: {index, start, size} in pixels, the fixed ones first.
        Private Shared Function Spans(ByVal fixedN As Integer, ByVal first As Integer, ByVal count As Integer, ByVal size As Func(Of Integer, Integer), ByVal limit As Integer) As List(Of Integer())
            Dim l As New List(Of Integer())
            Dim p As Integer = 0, i As Integer = 0
            Do While i < count AndAlso p < limit
                If i = fixedN AndAlso first > i Then i = first : Continue Do
                Dim s As Integer = size(i)
                If s > 0 Then
                    l.Add(New Integer() {i, p, s})
                    p += s
                End If
                i += 1
            Loop
            Return l
        End Function

        Private Function RowSpans() As List(Of Integer())
            Return Spans(mFixedRows, mTopRow, mRows.Count, AddressOf PxH, DataArea.Height)
        End Function

        Private Function ColSpans() As List(Of Integer())
            Return Spans(mFixedCols, mLeftCol, mCols.Count, AddressOf PxW, DataArea.Width)
        End Function

        Private Shared Function Find(ByVal l As List(Of Integer()), ByVal p As Integer) As Integer
            For Each s In l
                If p >= s(1) AndAlso p < s(1) + s(2) Then Return s(0)
            Next
            Return -1
        End Function

        Private Function FixedSize(ByVal n As Integer, ByVal size As Func(Of Integer, Integer)) As Integer
            Dim t As Integer = 0
            For i As Integer = 0 To n - 1
                t += size(i)
            Next
            Return t
        End Function

        ' The last first-scrolling row (column) that still fills the view down to the last row.
        Private Shared Function MaxFirst(ByVal fixedN As Integer, ByVal count As Integer, ByVal size As Func(Of Integer, Integer), ByVal avail As Integer) As Integer
            Dim acc As Integer = 0
            For i As Integer = count - 1 To fixedN Step -1
                acc += size(i)
                If acc > avail Then Return Math.Min(i + 1, count - 1)
            Next
            Return fixedN
        End Function

        Private Function MaxTopRow() As Integer
            Return MaxFirst(mFixedRows, mRows.Count, AddressOf PxH, DataArea.Height - FixedSize(mFixedRows, AddressOf PxH))
        End Function

        Private Function MaxLeftCol() As Integer
            Return MaxFirst(mFixedCols, mCols.Count, AddressOf PxW, DataArea.Width - FixedSize(mFixedCols, AddressOf PxW))
        End Function


        <Browsable(False)>
        Public Property TopRow() As Integer
            Get
                Return mTopRow
            End Get
            Set(ByVal value As Integer)
                value = Math.Max(mFixedRows, Math.Min(value, MaxTopRow()))
                If value = mTopRow Then Return
                mTopRow = value
                Changed(True)
                RaiseEvent Scroll(Me, EventArgs.Empty)
            End Set
        End Property


        <Browsable(False)>
        Public Property LeftCol() As Integer
            Get
                Return mLeftCol
            End Get
            Set(ByVal value As Integer)
                value = Math.Max(mFixedCols, Math.Min(value, MaxLeftCol()))
                If value = mLeftCol Then Return
                mLeftCol = value
                Changed(True)
                RaiseEvent Scroll(Me, EventArgs.Empty)
            End Set
        End Property

        ' Scrolls so that cell (r, c) is in view.
        Private Sub EnsureVisible(ByVal r As Integer, ByVal c As Integer)
            Dim area As Rectangle = DataArea()
            If r >= mFixedRows AndAlso r < mRows.Count Then
                If r < mTopRow Then
                    TopRow = r
                Else
                    Dim minTop As Integer = MaxFirst(mFixedRows, r + 1, AddressOf PxH, area.Height - FixedSize(mFixedRows, AddressOf PxH))
                    If mTopRow < minTop Then TopRow = minTop
                End If
            End If
            If c >= mFixedCols AndAlso c < mCols.Count Then
                If c < mLeftCol Then
                    LeftCol = c
                Else
                    Dim minLeft As Integer = MaxFirst(mFixedCols, c + 1, AddressOf PxW, area.Width - FixedSize(mFixedCols, AddressOf PxW))
                    If mLeftCol < minLeft Then LeftCol = minLeft
                End If
            End If
        End Sub

        ' Top of row r from the top of the grid, as it is scrolled now.
        Private Function RowTop(ByVal r As Integer) As Integer
            If r < mFixedRows Then Return FixedSize(r, AddressOf PxH)
            Dim y As Integer = FixedSize(mFixedRows, AddressOf PxH)
            For i As Integer = mTopRow To r - 1
                y += PxH(i)
            Next
            For i As Integer = r To mTopRow - 1
                y -= PxH(i)
            Next
            Return y
        End Function

        Private Function ColLeft(ByVal c As Integer) As Integer
            If c < mFixedCols Then Return FixedSize(c, AddressOf PxW)
            Dim x As Integer = FixedSize(mFixedCols, AddressOf PxW)
            For i As Integer = mLeftCol To c - 1
                x += PxW(i)
            Next
            For i As Integer = c To mLeftCol - 1
                x -= PxW(i)
            Next
            Return x
        End Function

        Public ReadOnly Property RowPos(ByVal Index As Integer) As Integer
            Get
                If Index < 0 OrElse Index >= mRows.Count Then Err.Raise(381, , "Subscript out of range")
                Return RowTop(Index) * TPP
            End Get
        End Property

        Public ReadOnly Property RowIsVisible(ByVal Index As Integer) As Boolean
            Get
                Return RowSpans().Exists(Function(s) s(0) = Index)
            End Get
        End Property

        Public ReadOnly Property ColIsVisible(ByVal Index As Integer) As Boolean
            Get
                Return ColSpans().Exists(Function(s) s(0) = Index)
            End Get
        End Property

        Public ReadOnly Property ScrollBarVisible(ByVal Bar As ScrollBarsSettings) As Boolean
            Get
                If mLayoutDirty Then UpdateScrollBars()
                Return ((Bar And ScrollBarsSettings.ScrollBarHorizontal) <> 0 AndAlso mHBarOn) OrElse ((Bar And ScrollBarsSettings.wgScrollBarVertical) <> 0 AndAlso mVBarOn)
            End Get
        End Property

        ' Position and size of the current cell; reading CellLeft or CellTop scrolls it into view.
        Public ReadOnly Property CellLeft() As Integer
            Get
                If mRow < 0 OrElse mCol < 0 Then Return 0
                EnsureVisible(mRow, mCol)
                Return ColLeft(mCol) * TPP
            End Get
        End Property

        Public ReadOnly Property CellTop() As Integer
            Get
                If mRow < 0 OrElse mCol < 0 Then Return 0
                EnsureVisible(mRow, mCol)
                Return RowTop(mRow) * TPP
            End Get
        End Property

        Public ReadOnly Property CellWidth() As Integer
            Get
                If mCol < 0 Then Return 0
                Return PxW(mCol) * TPP
            End Get
        End Property

        Public ReadOnly Property CellHeight() As Integer
            Get
                If mRow < 0 Then Return 0
                Return PxH(mRow) * TPP
            End Get
        End Property

        ' The cell under the mouse, -1 off the cells.
        Public ReadOnly Property MouseRow() As Integer
            Get
                Return Find(RowSpans(), mMouseY)
            End Get
        End Property

        Public ReadOnly Property MouseCol() As Integer
            Get
                Return Find(ColSpans(), mMouseX)
            End Get
        End Property

        '---- scroll bars -------------------------------------------------------------------------

        Private Sub UpdateScrollBars()
            mLayoutDirty = False
            For pass As Integer = 1 To 2
                mVBarOn = (mScrollBars And ScrollBarsSettings.wgScrollBarVertical) <> 0 AndAlso MaxTopRow() > mFixedRows
                mHBarOn = (mScrollBars And ScrollBarsSettings.ScrollBarHorizontal) <> 0 AndAlso MaxLeftCol() > mFixedCols
            Next
            mTopRow = Math.Max(mFixedRows, Math.Min(mTopRow, MaxTopRow()))
            mLeftCol = Math.Max(mFixedCols, Math.Min(mLeftCol, MaxLeftCol()))
            mUpdatingBars = True
            Dim area As Rectangle = DataArea()
            VBar.SetBounds(area.Width, 0, VBar.Width, area.Height)
            HBar.SetBounds(0, area.Height, area.Width, HBar.Height)
            If mVBarOn Then SetBar(VBar, mFixedRows, mRows.Count - 1, MaxTopRow(), mTopRow)
            If mHBarOn Then SetBar(HBar, mFixedCols, mCols.Count - 1, MaxLeftCol(), mLeftCol)
            VBar.Visible = mVBarOn
            HBar.Visible = mHBarOn
            mUpdatingBars = False
        End Sub

        ' The bar's largest reachable value is Maximum - LargeChange + 1 = maxFirst.
        Private Shared Sub SetBar(ByVal bar As ScrollBar, ByVal min As Integer, ByVal max As Integer, ByVal maxFirst As Integer, ByVal value As Integer)
            bar.Minimum = min
            bar.Maximum = Math.Max(min, max)
            bar.LargeChange = Math.Max(1, max - maxFirst + 1)
            bar.SmallChange = 1
            bar.Value = Math.Max(min, Math.Min(value, bar.Maximum))
        End Sub

        Private Sub VBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles VBar.ValueChanged
            If Not mUpdatingBars Then TopRow = VBar.Value
        End Sub

        Private Sub HBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HBar.ValueChanged
            If Not mUpdatingBars Then LeftCol = HBar.Value
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            Changed(True)
            MyBase.OnResize(e)
        End Sub

        '---- painting ----------------------------------------------------------------------------

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            mPaintPending = False
            If mLayoutDirty Then UpdateScrollBars()
            Dim g As Graphics = e.Graphics
            Dim area As Rectangle = DataArea()
            Using b As New SolidBrush(mBackBkg)
                g.FillRectangle(b, area)
            End Using
            If mVBarOn AndAlso mHBarOn Then g.FillRectangle(SystemBrushes.Control, area.Right, area.Bottom, ClientSize.Width - area.Right, ClientSize.Height - area.Bottom)
            Dim rs As List(Of Integer()) = RowSpans(), cs As List(Of Integer()) = ColSpans()
            Dim r1, c1, r2, c2 As Integer
            SelRange(r1, c1, r2, c2)
            For Each rsp In rs
                Dim r As Integer = rsp(0), gr As GridRow = mRows(r)
                Dim ma As Integer = -1, mb As Integer = -1
                If gr.MergeRange <> "" Then
                    Dim p() As String = gr.MergeRange.Split(New Char() {"-"c, ","c, ":"c, " "c}, StringSplitOptions.RemoveEmptyEntries)
                    If p.Length >= 2 AndAlso IsNumeric(p(0)) AndAlso IsNumeric(p(1)) Then ma = CInt(p(0)) : mb = CInt(p(1))
                End If
                Dim merge As Boolean = mMergeCells <> 0 AndAlso (gr.Merge OrElse ma >= 0)
                Dim i As Integer = 0
                Do While i < cs.Count
                    Dim c As Integer = cs(i)(0), j As Integer = i
                    If merge Then
                        Do While j + 1 < cs.Count
                            Dim n As Integer = cs(j + 1)(0)
                            If (n < mFixedCols) <> (c < mFixedCols) Then Exit Do
                            Dim sameText As Boolean = gr.Merge AndAlso gr.Text(n) <> "" AndAlso gr.Text(n) = gr.Text(c)
                            If Not (sameText OrElse (c >= ma AndAlso n <= mb)) Then Exit Do
                            j += 1
                        Loop
                    End If
                    Dim rc As New Rectangle(cs(i)(1), rsp(1), cs(j)(1) + cs(j)(2) - cs(i)(1), rsp(2))
                    Dim sel As Boolean = mHighLight <> 0 AndAlso r >= r1 AndAlso r <= r2 AndAlso c >= c1 AndAlso c <= c2 AndAlso
                        r >= mFixedRows AndAlso c >= mFixedCols AndAlso Not (r = mRow AndAlso c = mCol AndAlso mFocusRect <> FlexFocusRectConstants.flexFocusNone)
                    DrawCell(g, r, c, rc, sel)
                    i = j + 1
                Loop
            Next
            If mFocusRect <> FlexFocusRectConstants.flexFocusNone AndAlso Focused AndAlso mRow >= mFixedRows AndAlso mCol >= mFixedCols Then
                Dim ry = rs.Find(Function(s) s(0) = mRow), cx = cs.Find(Function(s) s(0) = mCol)
                If ry IsNot Nothing AndAlso cx IsNot Nothing Then ControlPaint.DrawFocusRectangle(g, New Rectangle(cx(1), ry(1), cx(2) - 1, ry(2) - 1))
            End If
        End Sub

        Private Sub DrawCell(ByVal g As Graphics, ByVal r As Integer, ByVal c As Integer, ByVal rc As Rectangle, ByVal sel As Boolean)
            Dim fixedCell As Boolean = r < mFixedRows OrElse c < mFixedCols
            Dim f As CellFmt = FmtAt(r, c)
            Dim back As Color = If(fixedCell, mBackFixed, BackColor), fore As Color = ForeColor
            If f IsNot Nothing AndAlso Not f.BackColor.IsEmpty Then back = f.BackColor
            If f IsNot Nothing AndAlso Not f.ForeColor.IsEmpty Then fore = f.ForeColor
            If sel Then back = mBackSel : fore = mForeSel
            Using b As New SolidBrush(back)
                g.FillRectangle(b, rc)
            End Using
            If f IsNot Nothing AndAlso f.Picture <> "" Then
                Dim img As Image = PicOf(f.Picture)
                If img IsNot Nothing Then
                    Dim sz As Size = PicSize(img, rc.Height)
                    g.DrawImage(img, New Rectangle(rc.X + Place(f.PicAlign \ 3, rc.Width - sz.Width), rc.Y + Place(f.PicAlign Mod 3, rc.Height - sz.Height), sz.Width, sz.Height))
                End If
            End If
            Dim s As String = mRows(r).Text(c)
            If s <> "" Then
                Dim al As Integer = If(f IsNot Nothing AndAlso f.Align >= 0, f.Align, mCols(c).Align)
                If al < 0 OrElse al > 8 Then al = If(IsNumeric(s), 7, 1)
                Using sf As New StringFormat, b As New SolidBrush(fore)
                    sf.Alignment = CType(al \ 3, StringAlignment)
                    sf.LineAlignment = CType(al Mod 3, StringAlignment)
                    sf.Trimming = StringTrimming.None
                    If Not mWordWrap Then sf.FormatFlags = StringFormatFlags.NoWrap
                    g.DrawString(s, If(f IsNot Nothing AndAlso f.Font IsNot Nothing, f.Font, Font), b, New RectangleF(rc.X + 2, rc.Y + 1, rc.Width - 4, rc.Height - 2), sf)
                End Using
            End If
            If If(fixedCell, mGridLinesFixed, mGridLines) <> 0 Then
                Using p As New Pen(If(fixedCell, mGridColorFixed, mGridColor))
                    g.DrawLine(p, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                    g.DrawLine(p, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
                End Using
            End If
        End Sub

        ' Offset for alignment part 0 (start), 1 (centre) or 2 (end) in free space.
        Private Shared Function Place(ByVal part As Integer, ByVal free As Integer) As Integer
            If part = 1 Then Return free \ 2
            If part = 2 Then Return free
            Return 0
        End Function

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            Changed()
            MyBase.OnGotFocus(e)
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            Changed()
            MyBase.OnLostFocus(e)
        End Sub

        '---- keyboard ----------------------------------------------------------------------------

        Private Shared Function ShiftOf(ByVal k As Keys) As Short
            Dim s As Short = 0
            If (k And Keys.Shift) = Keys.Shift Then s = s Or 1S
            If (k And Keys.Control) = Keys.Control Then s = s Or 2S
            If (k And Keys.Alt) = Keys.Alt Then s = s Or 4S
            Return s
        End Function

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ' A handler that sets keyCode to 0 stops the grid from moving the current cell.
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Dim a As New __wingrid_KeyDownEvent(CShort(e.KeyCode), ShiftOf(e.Modifiers))
            RaiseEvent KeyDownEvent(Me, a)
            If a.keyCode = 0 Then e.Handled = True Else Navigate(CType(a.keyCode, Keys), (a.shift And 1S) <> 0)
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            RaiseEvent KeyUpEvent(Me, New __wingrid_KeyUpEvent(CShort(e.KeyCode), ShiftOf(e.Modifiers)))
            MyBase.OnKeyUp(e)
        End Sub

        ' The handler's keyAscii goes on; 0 swallows the key.
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            Dim a As New __wingrid_KeyPressEvent(CShort(Math.Min(AscW(e.KeyChar), Short.MaxValue)))
            RaiseEvent KeyPressEvent(Me, a)
            If a.keyAscii = 0 Then e.Handled = True Else e.KeyChar = ChrW(a.keyAscii)
            MyBase.OnKeyPress(e)
        End Sub

        ' Arrow, page, Home and End keys move the current cell over the visible scrolling cells;
        ' with Shift they move the end of the selection.
        Private Sub Navigate(ByVal key As Keys, ByVal extend As Boolean)
            If mRow < 0 OrElse mCol < 0 OrElse mRows.Count <= mFixedRows OrElse mCols.Count <= mFixedCols Then Return
            Dim r As Integer = If(extend, mRowSel, mRow), c As Integer = If(extend, mColSel, mCol)
            Dim page As Integer = Math.Max(1, RowSpans().Count - mFixedRows - 1)
            Select Case key
                Case Keys.Up : r = StepTo(r, -1, 1, mFixedRows, mRows.Count, AddressOf PxH)
                Case Keys.Down : r = StepTo(r, 1, 1, mFixedRows, mRows.Count, AddressOf PxH)
                Case Keys.PageUp : r = StepTo(r, -1, page, mFixedRows, mRows.Count, AddressOf PxH)
                Case Keys.PageDown : r = StepTo(r, 1, page, mFixedRows, mRows.Count, AddressOf PxH)
                Case Keys.Left : c = StepTo(c, -1, 1, mFixedCols, mCols.Count, AddressOf PxW)
                Case Keys.Right : c = StepTo(c, 1, 1, mFixedCols, mCols.Count, AddressOf PxW)
                Case Keys.Home : c = StepTo(mFixedCols - 1, 1, 1, mFixedCols, mCols.Count, AddressOf PxW)
                Case Keys.End : c = StepTo(mCols.Count, -1, 1, mFixedCols, mCols.Count, AddressOf PxW)
                Case Else : Return
            End Select
            If extend Then MoveTo(mRow, mCol, r, c) Else MoveTo(r, c, r, c)
            EnsureVisible(r, c)
        End Sub

        ' n visible steps from i in direction d, staying on a visible scrolling row (column).
        Private Shared Function StepTo(ByVal i As Integer, ByVal d As Integer, ByVal n As Integer, ByVal lo As Integer, ByVal count As Integer, ByVal size As Func(Of Integer, Integer)) As Integer
            Dim best As Integer = If(i >= lo AndAlso i < count, i, -1)
            Dim j As Integer = i + d
            Do While n > 0 AndAlso j >= lo AndAlso j < count
                If size(j) > 0 Then best = j : n -= 1
                j += d
            Loop
            Return If(best < 0, Math.Max(lo, Math.Min(i, count - 1)), best)
        End Function

        '---- mouse -------------------------------------------------------------------------------

        Private Shared Function ButtonOf(ByVal b As MouseButtons) As Short
            Select Case b
                Case MouseButtons.Left : Return 1
                Case MouseButtons.Right : Return 2
                Case MouseButtons.Middle : Return 4
            End Select
            Return 0
        End Function

        ' A left click on a scrolling cell makes it current (with Shift, extends the selection)
        ' before MouseDownEvent is raised; x and y are in pixels.
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            mMouseX = e.X : mMouseY = e.Y
            If CanFocus AndAlso Not Focused Then Focus()
            RaiseEvent BeforeMouseDown(Me, New __wingrid_BeforeMouseDownEvent)
            If e.Button = MouseButtons.Left Then
                Dim r As Integer = MouseRow, c As Integer = MouseCol
                If r >= mFixedRows AndAlso c >= mFixedCols Then
                    If (ModifierKeys And Keys.Shift) = Keys.Shift Then MoveTo(mRow, mCol, r, c) Else MoveTo(r, c, r, c)
                    mDragging = True
                End If
            End If
            RaiseEvent MouseDownEvent(Me, New __wingrid_MouseDownEvent(ButtonOf(e.Button), ShiftOf(ModifierKeys), e.X, e.Y))
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            mMouseX = e.X : mMouseY = e.Y
            If mDragging AndAlso e.Button = MouseButtons.Left Then
                Dim r As Integer = MouseRow, c As Integer = MouseCol
                If r >= mFixedRows AndAlso c >= mFixedCols Then MoveTo(mRow, mCol, r, c)
            End If
            RaiseEvent MouseMoveEvent(Me, New __wingrid_MouseMoveEvent(ButtonOf(e.Button), ShiftOf(ModifierKeys), e.X, e.Y))
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            mMouseX = e.X : mMouseY = e.Y
            mDragging = False
            RaiseEvent MouseUpEvent(Me, New __wingrid_MouseUpEvent(ButtonOf(e.Button), ShiftOf(ModifierKeys), e.X, e.Y))
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            RaiseEvent ClickEvent(Me, e)
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            RaiseEvent DblClick(Me, e)
            MyBase.OnDoubleClick(e)
        End Sub

        ' Three rows a notch.
        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            RaiseEvent MouseWheelEvent(Me, New __wingrid_MouseWheelEvent(e.Delta))
            TopRow = mTopRow - e.Delta \ 40
            MyBase.OnMouseWheel(e)
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
            RaiseEvent MouseEnterEvent(Me, e)
            MyBase.OnMouseEnter(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            RaiseEvent MouseLeaveEvent(Me, e)
            MyBase.OnMouseLeave(e)
        End Sub

    End Class

End Namespace
