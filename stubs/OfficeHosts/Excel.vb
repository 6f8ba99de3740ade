' Stand-in for Excel (Microsoft Office), which the program makes with CreateObject("Excel.Application")
' and drives late-bound to lay out its reports. Excel itself is not rebuilt: the application,
' workbooks, sheets and ranges have the members the program calls; cells keep the values written
' to them, and formatting, printing and window members are taken and do nothing. A workbook is
' written as plain text, one block a sheet ("[name]" and then its rows, cells separated by tabs):
' to its file by SaveAs/Save, and when Excel is made visible, where it would be shown to the user,
' each workbook that has no file of its own goes to <temp folder>/<workbook name>.txt. A new
' workbook has three empty sheets; a template's content is not read.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace OfficeHosts

    <ProgId("Excel.Application")>
    Public Class ExcelApplication
        Private shown As Boolean
        Public ReadOnly Property Version As String = "0.0"
        Public ReadOnly Property Workbooks As ExcelWorkbooks
        Public Property CutCopyMode As Integer

        Public Sub New()
            Workbooks = New ExcelWorkbooks(Me)
        End Sub

        ''' <summary>Showing Excel shows its workbooks: each one not saved to a file is written to the temp folder.</summary>
        Public Property Visible As Boolean
            Get
                Return shown
            End Get
            Set(ByVal value As Boolean)
                shown = value
                If value Then
                    For Each book As ExcelWorkbook In Workbooks.Items
                        If book.Path = "" Then book.WriteTo(System.IO.Path.Combine(System.IO.Path.GetTempPath(), book.Name & ".txt"))
                    Next
                End If
            End Set
        End Property

        Public ReadOnly Property ActiveSheet As ExcelWorksheet
            Get
                Return Workbooks.Active.ActiveSheet
            End Get
        End Property

        Public ReadOnly Property Worksheets As ExcelSheets
            Get
                Return Workbooks.Active.Worksheets
            End Get
        End Property

        ''' <summary>One range of the areas of all the ranges given.</summary>
        Public Function Union(ByVal Arg1 As ExcelRange, ByVal Arg2 As ExcelRange) As ExcelRange
            Dim areas As New List(Of Integer())(Arg1.Areas)
            areas.AddRange(Arg2.Areas)
            Return New ExcelRange(Arg1.Sheet, areas)
        End Function

        Public Sub Quit()
            Workbooks.Items.Clear()
        End Sub
    End Class

    Public Class ExcelWorkbooks
        Private ReadOnly app As ExcelApplication
        Private made As Integer
        Friend ReadOnly Items As New List(Of ExcelWorkbook)

        Friend Sub New(ByVal app As ExcelApplication)
            Me.app = app
        End Sub

        Friend ReadOnly Property Active As ExcelWorkbook
            Get
                Return Items(Items.Count - 1)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As ExcelWorkbook
            Get
                Return Items(Index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>A new workbook: "Book1", "Book2", … or, from a template file, the template's name and its number.</summary>
        Public Function Add(Optional ByVal Template As String = "") As ExcelWorkbook
            made += 1
            Dim name As String = "Book" & made
            If Template <> "" Then
                Dim file As String = LocalPath(Template)
                If Not System.IO.File.Exists(file) Then Throw New FileNotFoundException("'" & Template & "' could not be found.", file)
                name = System.IO.Path.GetFileNameWithoutExtension(file) & made
            End If
            Items.Add(New ExcelWorkbook(app, name))
            Return Items(Items.Count - 1)
        End Function

        Public Function Open(ByVal Filename As String) As ExcelWorkbook
            Return Add(Filename)
        End Function

        Friend Shared Function LocalPath(ByVal file As String) As String
            Return If(System.IO.Path.DirectorySeparatorChar = "/"c, file.Replace("\"c, "/"c), file)
        End Function
    End Class

    Public Class ExcelWorkbook
        Public ReadOnly Property Application As ExcelApplication
        Public ReadOnly Property Worksheets As ExcelSheets
        Public Property Name As String
        ''' <summary>The folder of the file the workbook was saved to; "" before it is saved.</summary>
        Public Property Path As String = ""
        Friend ActiveSheet As ExcelWorksheet

        Friend Sub New(ByVal app As ExcelApplication, ByVal name As String)
            Application = app
            Me.Name = name
            Worksheets = New ExcelSheets(Me)
            Worksheets.Add(Count:=3)
        End Sub

        Public ReadOnly Property FullName As String
            Get
                Return If(Path = "", Name, System.IO.Path.Combine(Path, Name))
            End Get
        End Property

        Public Sub SaveAs(ByVal Filename As String, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing)
            Dim file As String = System.IO.Path.GetFullPath(ExcelWorkbooks.LocalPath(Filename))
            WriteTo(file)
            Path = System.IO.Path.GetDirectoryName(file)
            Name = System.IO.Path.GetFileName(file)
        End Sub

        ''' <summary>Saves to the workbook's file; one never saved goes under its name to the current folder.</summary>
        Public Sub Save()
            SaveAs(FullName)
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then Save()
            Application.Workbooks.Items.Remove(Me)
        End Sub

        ''' <summary>Each sheet as a block: "[name]", then its rows up to the last filled one, cells joined by tabs.</summary>
        Friend Sub WriteTo(ByVal file As String)
            Using w As New StreamWriter(file)
                For Each sheet As ExcelWorksheet In Worksheets.Items
                    w.WriteLine("[" & sheet.Name & "]")
                    sheet.WriteRows(w)
                    w.WriteLine()
                Next
            End Using
        End Sub
    End Class

    Public Class ExcelSheets
        Private ReadOnly book As ExcelWorkbook
        Friend ReadOnly Items As New List(Of ExcelWorksheet)

        Friend Sub New(ByVal book As ExcelWorkbook)
            Me.book = book
        End Sub

        ''' <summary>A sheet by its number (from 1) or its name; a name that is not there is an error.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As ExcelWorksheet
            Get
                If TypeOf Index Is String Then
                    For Each sheet As ExcelWorksheet In Items
                        If String.Equals(sheet.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return sheet
                    Next
                    Throw New ArgumentException("Subscript out of range: no sheet " & CStr(Index))
                End If
                Return Items(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>Count new sheets ("Sheet" and the next number), placed before the active sheet; the first new one becomes active.</summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing, Optional ByVal Type As Object = Nothing) As ExcelWorksheet
            Dim at As Integer = If(book.ActiveSheet Is Nothing, Items.Count, Items.IndexOf(book.ActiveSheet))
            For i As Integer = 1 To If(Count Is Nothing, 1, CInt(Count))
                Items.Insert(at + i - 1, New ExcelWorksheet(book, "Sheet" & (Items.Count + 1)))
            Next
            book.ActiveSheet = Items(at)
            Return book.ActiveSheet
        End Function
    End Class

    Public Class ExcelWorksheet
        Friend Const MaxRows As Integer = 1048576, MaxColumns As Integer = 16384
        Public ReadOnly Property Parent As ExcelWorkbook
        Public Property Name As String
        Public Property DisplayAutomaticPageBreaks As Boolean
        ''' <summary>The values written, by row * (MaxColumns + 1) + column.</summary>
        Friend ReadOnly Values As New Dictionary(Of Long, Object)

        Friend Sub New(ByVal book As ExcelWorkbook, ByVal name As String)
            Parent = book
            Me.Name = name
        End Sub

        Public ReadOnly Property Application As ExcelApplication
            Get
                Return Parent.Application
            End Get
        End Property

        ''' <summary>All the cells of the sheet, or one of them: Cells(row, column), Cells(, column), Cells(n) as Item takes them; set, that cell's value.</summary>
        Public Property Cells(Optional ByVal RowIndex As Object = Nothing, Optional ByVal ColumnIndex As Object = Nothing) As Object
            Get
                Dim all As ExcelRange = Area(1, 1, MaxRows, MaxColumns)
                If RowIndex Is Nothing AndAlso ColumnIndex Is Nothing Then Return all
                Return all(RowIndex, ColumnIndex)
            End Get
            Set(ByVal value As Object)
                CType(Cells(RowIndex, ColumnIndex), ExcelRange).Value = value
            End Set
        End Property

        ''' <summary>The range of an address ("E8:G27", "A1") or the block between two cells.</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As ExcelRange
            Get
                Dim a As ExcelRange = If(TypeOf Cell1 Is String, Address(CStr(Cell1)), CType(Cell1, ExcelRange))
                If Cell2 Is Nothing Then Return a
                Dim b As ExcelRange = If(TypeOf Cell2 Is String, Address(CStr(Cell2)), CType(Cell2, ExcelRange))
                Return Area(Math.Min(a.Row, b.Row), Math.Min(a.Column, b.Column), Math.Max(a.Areas(0)(2), b.Areas(0)(2)), Math.Max(a.Areas(0)(3), b.Areas(0)(3)))
            End Get
        End Property

        ''' <summary>Whole rows: Rows(2) or Rows("2:4").</summary>
        Public ReadOnly Property Rows(Optional ByVal Index As Object = Nothing) As ExcelRange
            Get
                If Index Is Nothing Then Return Cells()
                Dim span() As String = CStr(Index).Split(":"c)
                Return Area(CInt(span(0)), 1, CInt(span(span.Length - 1)), MaxColumns)
            End Get
        End Property

        ''' <summary>Whole columns by number: Columns(3).</summary>
        Public ReadOnly Property Columns(Optional ByVal Index As Object = Nothing) As ExcelRange
            Get
                If Index Is Nothing Then Return Cells()
                Return Area(1, CInt(Index), MaxRows, CInt(Index))
            End Get
        End Property

        ''' <summary>From A1 to the last row and column that hold a value.</summary>
        Public ReadOnly Property UsedRange As ExcelRange
            Get
                Dim lastRow As Integer = 1, lastCol As Integer = 1
                For Each key As Long In Values.Keys
                    lastRow = CInt(Math.Max(lastRow, key \ (MaxColumns + 1)))
                    lastCol = CInt(Math.Max(lastCol, key Mod (MaxColumns + 1)))
                Next
                Return Area(1, 1, lastRow, lastCol)
            End Get
        End Property

        Public Sub [Select]()
            Parent.ActiveSheet = Me
        End Sub

        Friend Function Area(ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer) As ExcelRange
            Return New ExcelRange(Me, New List(Of Integer()) From {New Integer() {top, left, bottom, right}})
        End Function

        ''' <summary>A1-style address: column letters then row number, one cell or two joined by ":".</summary>
        Private Function Address(ByVal text As String) As ExcelRange
            Dim ends As New List(Of Integer)
            For Each cell As String In text.Replace("$", "").ToUpperInvariant().Split(":"c)
                Dim col As Integer = 0, i As Integer = 0
                Do While i < cell.Length AndAlso Char.IsLetter(cell(i))
                    col = col * 26 + (AscW(cell(i)) - AscW("A"c) + 1)
                    i += 1
                Loop
                ends.Add(CInt(cell.Substring(i)))
                ends.Add(col)
            Next
            Return Area(ends(0), ends(1), ends(ends.Count - 2), ends(ends.Count - 1))
        End Function

        Friend Sub WriteRows(ByVal w As TextWriter)
            Dim used As ExcelRange = UsedRange
            If Values.Count = 0 Then Return
            For r As Integer = 1 To used.Areas(0)(2)
                Dim cells As New List(Of String)
                For c As Integer = 1 To used.Areas(0)(3)
                    Dim v As Object = Nothing
                    Values.TryGetValue(CLng(r) * (MaxColumns + 1) + c, v)
                    cells.Add(If(v Is Nothing, "", CStr(v)))
                Next
                w.WriteLine(String.Join(vbTab, cells).TrimEnd(ChrW(9)))
            Next
        End Sub
    End Class

    ''' <summary>Cells of one sheet: one or more rectangular areas, each {top, left, bottom, right}.</summary>
    Public Class ExcelRange
        Friend ReadOnly Sheet As ExcelWorksheet
        Friend ReadOnly Areas As List(Of Integer())
        Public Property NumberFormat As Object
        Public Property RowHeight As Object
        Public Property ColumnWidth As Object
        Public Property WrapText As Object
        Public Property HorizontalAlignment As Object
        Public Property VerticalAlignment As Object
        Public ReadOnly Property Font As New ExcelFont()

        Friend Sub New(ByVal sheet As ExcelWorksheet, ByVal areas As List(Of Integer()))
            Me.Sheet = sheet
            Me.Areas = areas
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return Areas(0)(0)
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return Areas(0)(1)
            End Get
        End Property

        ''' <summary>
        ''' A cell counted from the range's first cell: Item(row, column), or Item(n), the n-th cell
        ''' going along the rows. Setting it sets that cell's value. A cell before the sheet's first
        ''' row or column is an error, as in Excel.
        ''' </summary>
        Default Public Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
            Get
                Dim r As Integer = If(RowIndex Is Nothing, 1, CInt(RowIndex)), c As Integer
                If ColumnIndex Is Nothing Then
                    Dim width As Integer = Areas(0)(3) - Areas(0)(1) + 1
                    c = (r - 1) Mod width + 1
                    r = (r - 1) \ width + 1
                Else
                    c = CInt(ColumnIndex)
                End If
                If Row + r - 1 < 1 OrElse Column + c - 1 < 1 Then Throw New COMException("Application-defined or object-defined error", &H800A03EC)
                Return Sheet.Area(Row + r - 1, Column + c - 1, Row + r - 1, Column + c - 1)
            End Get
            Set(ByVal value As Object)
                CType(Item(RowIndex, ColumnIndex), ExcelRange).Value = value
            End Set
        End Property

        ''' <summary>One cell's value, or for more cells a two-dimensional array (from 1) of the first area's values; set, one value goes to every cell and a two-dimensional array fills the range from its first element (cells beyond the array get #N/A).</summary>
        Public Property Value As Object
            Get
                Dim a As Integer() = Areas(0), v As Object = Nothing
                If a(0) = a(2) AndAlso a(1) = a(3) Then Sheet.Values.TryGetValue(Key(Row, Column), v) : Return v
                Dim grid As Array = Array.CreateInstance(GetType(Object), {a(2) - a(0) + 1, a(3) - a(1) + 1}, {1, 1})
                For r As Integer = a(0) To a(2)
                    For c As Integer = a(1) To a(3)
                        If Sheet.Values.TryGetValue(Key(r, c), v) Then grid.SetValue(v, r - a(0) + 1, c - a(1) + 1)
                    Next
                Next
                Return grid
            End Get
            Set(ByVal value As Object)
                Dim grid As Array = TryCast(value, Array)
                For Each a As Integer() In Areas
                    For r As Integer = a(0) To a(2)
                        For c As Integer = a(1) To a(3)
                            Dim v As Object = value
                            If grid IsNot Nothing Then
                                Dim i As Integer = grid.GetLowerBound(0) + r - a(0), j As Integer = grid.GetLowerBound(1) + c - a(1)
                                v = If(i <= grid.GetUpperBound(0) AndAlso j <= grid.GetUpperBound(1), grid.GetValue(i, j), "#N/A")
                            End If
                            If v Is Nothing OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then
                                Sheet.Values.Remove(Key(r, c))
                            Else
                                Sheet.Values(Key(r, c)) = v
                            End If
                        Next
                    Next
                Next
            End Set
        End Property

        ''' <summary>As Value: the program writes whole blocks of text through it.</summary>
        Public Property FormulaArray As Object
            Get
                Return Value
            End Get
            Set(ByVal value As Object)
                Me.Value = value
            End Set
        End Property

        Public ReadOnly Property EntireColumn As ExcelRange
            Get
                Return Sheet.Area(1, Column, ExcelWorksheet.MaxRows, Areas(0)(3))
            End Get
        End Property

        Public ReadOnly Property Borders(ByVal Index As Object) As ExcelBorder
            Get
                Return New ExcelBorder()
            End Get
        End Property

        ''' <summary>Empties the cells.</summary>
        Public Sub Clear()
            For Each a As Integer() In Areas
                For Each k As Long In New List(Of Long)(Sheet.Values.Keys)
                    Dim r As Long = k \ (ExcelWorksheet.MaxColumns + 1), c As Long = k Mod (ExcelWorksheet.MaxColumns + 1)
                    If r >= a(0) AndAlso r <= a(2) AndAlso c >= a(1) AndAlso c <= a(3) Then Sheet.Values.Remove(k)
                Next
            Next
        End Sub

        Public Sub InsertIndent(ByVal InsertAmount As Integer)
        End Sub

        Public Sub AutoFit()
        End Sub

        Private Shared Function Key(ByVal r As Integer, ByVal c As Integer) As Long
            Return CLng(r) * (ExcelWorksheet.MaxColumns + 1) + c
        End Function
    End Class

    Public Class ExcelFont
        Public Property Bold As Object
        Public Property Name As Object
        Public Property Size As Object
        Public Property Color As Object
    End Class

    Public Class ExcelBorder
        Public Property LineStyle As Object
        Public Property Weight As Object
        Public Property ColorIndex As Object
    End Class

End Namespace
