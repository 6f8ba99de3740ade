' Stand-in for ADODB.Recordset, Fields and Field over the Jet provider: the rows are read into
' memory when opened (as a client cursor holds them); edits, AddNew and Delete are written back to
' the source table at once, by rowid, when the source is one table and the lock is not read-only.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace ADODB

    Friend Class Col
        Public Name As String
        Public Kind As DataTypeEnum
        Public Size As Integer
    End Class

    Friend Class Row
        Public V() As Object
        Public Id As Object      ' rowid, or Nothing
    End Class

    Public Class Recordset
        Friend Cols As New List(Of Col)
        Private _all As New List(Of Row)
        Private _view As New List(Of Row)
        Private _pos As Integer
        Private _open As Boolean
        Private _con As Connection
        Private _table As String
        Private _source As String = ""
        Private _params As List(Of Object)
        Private _edit() As Object
        Private _dirty() As Boolean
        Private _adding As Boolean
        Private _deleted As Boolean
        Private _sort As String = ""
        Private _filter As Object = ""
        Private _loc As CursorLocationEnum = CursorLocationEnum.adUseServer
        Private _locSet As Boolean

        Public Property CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly
        Public Property LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly

        Public Property CursorLocation As CursorLocationEnum
            Get
                Return _loc
            End Get
            Set(value As CursorLocationEnum)
                _loc = value : _locSet = True
            End Set
        End Property

        Public ReadOnly Property State As Integer
            Get
                Return If(_open, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        Public ReadOnly Property Source As String
            Get
                Return _source
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Return Fields(Index)
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                CheckOpen()
                Return _pos >= _view.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                CheckOpen()
                Return _pos < 0 OrElse _view.Count = 0
            End Get
        End Property

        ' -1 for a forward-only server cursor, as ADO gives it.
        Public ReadOnly Property RecordCount As Integer
            Get
                CheckOpen()
                If _loc = CursorLocationEnum.adUseServer AndAlso CursorType = CursorTypeEnum.adOpenForwardOnly Then Return -1
                Return _view.Count
            End Get
        End Property

        Public Property Sort As String
            Get
                Return _sort
            End Get
            Set(value As String)
                _sort = If(value, "")
                If _open Then ApplyView()
            End Set
        End Property

        Public Property Filter As Object
            Get
                Return _filter
            End Get
            Set(value As Object)
                _filter = value
                If _open Then ApplyView()
            End Set
        End Property

        Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional Options As Integer = -1)
            If _open Then Throw OpenError()
            Dim con As Connection = Nothing, sql As String, params As List(Of Object) = Nothing
            If TypeOf Source Is Command Then
                Dim cmd As Command = DirectCast(Source, Command)
                con = cmd.ActiveConnection : sql = cmd.CommandText : params = cmd.Parameters.Values()
                If cmd.CommandType = CommandTypeEnum.adCmdTable Then Options = CommandTypeEnum.adCmdTable
            Else
                sql = If(CStr(Source), "")
            End If
            If TypeOf ActiveConnection Is Connection Then
                con = DirectCast(ActiveConnection, Connection)
            ElseIf TypeOf ActiveConnection Is String Then
                con = New Connection()
                con.Open(CStr(ActiveConnection))
            End If
            If con Is Nothing OrElse con.State = 0 Then Throw AdoError(3709, "The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            If CursorType <> CursorTypeEnum.adOpenUnspecified Then Me.CursorType = CursorType
            If LockType <> LockTypeEnum.adLockUnspecified Then Me.LockType = LockType
            If Not _locSet Then _loc = con.CursorLocation
            ' A table name alone (adCmdTable, or text with no blank) opens the whole table.
            If (Options > 0 AndAlso (Options And CommandTypeEnum.adCmdTable) <> 0) OrElse (sql.Trim() <> "" AndAlso Not sql.Trim().Contains(" ")) Then
                sql = "select * from " & If(sql.Trim().StartsWith("["), sql.Trim(), "[" & sql.Trim() & "]")
            End If
            _con = con : _source = sql : _params = params
            con.Run(sql, params, Me, Me.LockType <> LockTypeEnum.adLockReadOnly)
        End Sub

        ' Called by the connection with the rows of the source.
        Friend Sub Fill(con As Connection, rd As SqliteDataReader, table As String)
            _con = con : _table = table
            Cols.Clear() : _all.Clear()
            Dim ridAt As Integer = -1
            For i As Integer = 0 To rd.FieldCount - 1
                If rd.GetName(i) = "__rowid__" Then ridAt = i : Continue For
                Dim decl As String = If(rd.GetDataTypeName(i), "")
                Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(decl, "\((\d+)")
                Cols.Add(New Col With {.Name = rd.GetName(i), .Kind = KindOf(decl), .Size = If(m.Success, CInt(m.Groups(1).Value), 0)})
            Next
            While rd.Read()
                Dim r As New Row With {.V = New Object(Cols.Count - 1) {}}
                Dim c As Integer = 0
                For i As Integer = 0 To rd.FieldCount - 1
                    If i = ridAt Then r.Id = rd.GetInt64(i) : Continue For
                    r.V(c) = FromDb(Connection.Raw(rd, i), Cols(c).Kind)
                    c += 1
                Next
                _all.Add(r)
            End While
            ' An expression column takes its type from the values it gave.
            For c As Integer = 0 To Cols.Count - 1
                If Cols(c).Kind <> DataTypeEnum.adEmpty Then Continue For
                Cols(c).Kind = DataTypeEnum.adVarWChar
                For Each r As Row In _all
                    If IsDBNull(r.V(c)) Then Continue For
                    If TypeOf r.V(c) Is Integer OrElse TypeOf r.V(c) Is Long Then Cols(c).Kind = DataTypeEnum.adInteger
                    If TypeOf r.V(c) Is Double Then Cols(c).Kind = DataTypeEnum.adDouble
                    Exit For
                Next
            Next
            _open = True
            ApplyView()
        End Sub

        Public Sub Close()
            CheckOpen()
            If _edit IsNot Nothing Then Throw AdoError(3219, "Operation is not allowed in this context.")
            _open = False
            _all.Clear() : _view.Clear() : Cols.Clear()
        End Sub

        Public Sub Requery(Optional Options As Integer = -1)
            CheckOpen()
            _edit = Nothing : _adding = False
            _open = False
            _con.Run(_source, _params, Me, LockType <> LockTypeEnum.adLockReadOnly)
        End Sub

        ' ---- moving ----

        Public Sub MoveFirst()
            Leave()
            If _view.Count = 0 Then Throw NoCurrentRecord()
            _pos = 0
        End Sub

        Public Sub MoveLast()
            Leave()
            If _view.Count = 0 Then Throw NoCurrentRecord()
            _pos = _view.Count - 1
        End Sub

        Public Sub MoveNext()
            Dim wasDeleted As Boolean = _deleted
            Leave()
            If wasDeleted Then Return                  ' the next row has moved up into place
            If _pos >= _view.Count Then Throw NoCurrentRecord()
            _pos += 1
        End Sub

        Public Sub MovePrevious()
            Leave()
            If _pos < 0 Then Throw NoCurrentRecord()
            _pos -= 1
        End Sub

        ' A pending edit is saved when the cursor leaves the row, as ADO does.
        Private Sub Leave()
            CheckOpen()
            If _edit IsNot Nothing Then Update()
            _deleted = False
        End Sub

        Public Sub Find(Criteria As String, Optional SkipRecords As Integer = 0, Optional SearchDirection As SearchDirectionEnum = SearchDirectionEnum.adSearchForward, Optional Start As Object = Nothing)
            CheckOpen()
            If _pos < 0 OrElse _pos >= _view.Count Then Throw NoCurrentRecord()
            Dim wasDeleted As Boolean = _deleted
            Leave()
            Dim crit As List(Of Object()) = ParseCriteria(Criteria)
            Dim stp As Integer = If(SearchDirection = SearchDirectionEnum.adSearchBackward, -1, 1)
            Dim k As Integer = _pos + SkipRecords * stp
            If wasDeleted AndAlso stp < 0 Then k -= 1
            While k >= 0 AndAlso k < _view.Count
                If Matches(_view(k), crit) Then _pos = k : Return
                k += stp
            End While
            _pos = If(stp > 0, _view.Count, -1)
        End Sub

        ' ---- editing ----

        Public Sub AddNew(Optional FieldList As Object = Nothing, Optional Values As Object = Nothing)
            Leave()
            If LockType = LockTypeEnum.adLockReadOnly OrElse _table Is Nothing Then Throw NotUpdatable()
            _adding = True
            _edit = New Object(Cols.Count - 1) {}
            For i As Integer = 0 To Cols.Count - 1 : _edit(i) = DBNull.Value : Next
            _dirty = New Boolean(Cols.Count - 1) {}
        End Sub

        Public Sub Update(Optional Fields As Object = Nothing, Optional Values As Object = Nothing)
            CheckOpen()
            If Fields IsNot Nothing AndAlso Not TypeOf Fields Is System.Reflection.Missing Then SetValue(IndexOf(Fields), Values)
            If _edit Is Nothing Then Return
            Dim names As New List(Of String), vals As New List(Of Object)
            For i As Integer = 0 To Cols.Count - 1
                If _dirty(i) Then names.Add(Cols(i).Name) : vals.Add(ToDb(_edit(i), Cols(i).Kind))
            Next
            Try
                If _adding Then
                    Dim r As New Row With {.V = _edit}
                    r.Id = _con.WriteRow(_table, names, vals, Nothing)
                    Dim stored As Dictionary(Of String, Object) = _con.ReadRow(_table, CLng(r.Id))
                    For i As Integer = 0 To Cols.Count - 1
                        If stored.ContainsKey(Cols(i).Name) Then r.V(i) = stored(Cols(i).Name)
                    Next
                    _all.Add(r) : _view.Add(r)
                    _pos = _view.Count - 1
                Else
                    _con.WriteRow(_table, names, vals, _view(_pos).Id)
                    _view(_pos).V = _edit
                End If
            Catch ex As Exception
                Throw JetError(ex, "", _con.DataSource)
            End Try
            _edit = Nothing : _adding = False
        End Sub

        Public Sub CancelUpdate()
            CheckOpen()
            _edit = Nothing : _adding = False
        End Sub

        Public Sub Delete(Optional AffectRecords As AffectEnum = AffectEnum.adAffectCurrent)
            CheckOpen()
            If LockType = LockTypeEnum.adLockReadOnly Then Throw NotUpdatable()
            If _adding Then CancelUpdate() : Return
            If _deleted OrElse _pos < 0 OrElse _pos >= _view.Count Then Throw NoCurrentRecord()
            If _table Is Nothing Then Throw New COMException("Operation must use an updateable query.", -2147467259)
            Try
                _con.Exec("DELETE FROM " & _table & " WHERE rowid = ?", New Object() {_view(_pos).Id})
            Catch ex As Exception
                Throw JetError(ex, "", _con.DataSource)
            End Try
            _edit = Nothing
            _all.Remove(_view(_pos))
            _view.RemoveAt(_pos)
            _deleted = True
        End Sub

        ' ---- fields ----

        Friend Function IndexOf(Index As Object) As Integer
            If TypeOf Index Is String Then
                Dim nm As String = CStr(Index).Trim("["c, "]"c)
                For i As Integer = 0 To Cols.Count - 1
                    If String.Equals(Cols(i).Name, nm, StringComparison.OrdinalIgnoreCase) Then Return i
                Next
            ElseIf Index IsNot Nothing AndAlso IsNumeric(Index) Then
                Dim i As Integer = CInt(Index)
                If i >= 0 AndAlso i < Cols.Count Then Return i
            End If
            Throw AdoError(3265, "Item cannot be found in the collection corresponding to the requested name or ordinal.")
        End Function

        Friend Function GetValue(i As Integer) As Object
            CheckOpen()
            If _edit IsNot Nothing Then Return _edit(i)
            If _deleted OrElse _pos < 0 OrElse _pos >= _view.Count Then Throw NoCurrentRecord()
            Return _view(_pos).V(i)
        End Function

        Friend Sub SetValue(i As Integer, v As Object)
            CheckOpen()
            If LockType = LockTypeEnum.adLockReadOnly OrElse _table Is Nothing Then Throw NotUpdatable()
            If _edit Is Nothing Then
                If _deleted OrElse _pos < 0 OrElse _pos >= _view.Count Then Throw NoCurrentRecord()
                _edit = DirectCast(_view(_pos).V.Clone(), Object())
                _dirty = New Boolean(Cols.Count - 1) {}
            End If
            _edit(i) = FromDb(ToDb(v, Cols(i).Kind), Cols(i).Kind)
            _dirty(i) = True
        End Sub

        Private Sub CheckOpen()
            If Not _open Then Throw ClosedError()
        End Sub

        ' ---- filter, sort, find criteria ----

        Private Sub ApplyView()
            Dim f As String = If(_filter Is Nothing OrElse IsNumeric(_filter), "", CStr(_filter))
            Dim crit As List(Of Object()) = If(f.Trim() = "", Nothing, ParseCriteria(f))
            _view = New List(Of Row)
            For Each r As Row In _all
                If crit Is Nothing OrElse Matches(r, crit) Then _view.Add(r)
            Next
            If _sort.Trim() <> "" Then
                Dim keys As New List(Of Integer()), order As New Dictionary(Of Row, Integer)
                For Each part As String In _sort.Split(","c)
                    Dim w() As String = part.Trim().Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    If w.Length = 0 Then Continue For
                    Dim desc As Boolean = w.Length > 1 AndAlso w(w.Length - 1).Equals("DESC", StringComparison.OrdinalIgnoreCase)
                    Dim nm As String = If(w.Length > 1 AndAlso (desc OrElse w(w.Length - 1).Equals("ASC", StringComparison.OrdinalIgnoreCase)), String.Join(" ", w, 0, w.Length - 1), part.Trim())
                    keys.Add({IndexOf(nm), If(desc, -1, 1)})
                Next
                For i As Integer = 0 To _view.Count - 1 : order(_view(i)) = i : Next
                _view.Sort(Function(a, b)
                               For Each k As Integer() In keys
                                   Dim c As Integer = CompareValues(a.V(k(0)), b.V(k(0)))
                                   If c <> 0 Then Return c * k(1)
                               Next
                               Return order(a).CompareTo(order(b))
                           End Function)
            End If
            _pos = 0
            _deleted = False
        End Sub

        ' "col = 'x' AND [other] <> 5 AND c LIKE 'a*'" as (column, operator, value) triples.
        Private Function ParseCriteria(s As String) As List(Of Object())
            Dim r As New List(Of Object())
            Dim t As List(Of Tok) = Tokenize(s)
            Dim k As Integer = NextSig(t, -1)
            While k < t.Count
                Dim col As Integer = IndexOf(t(k).Text)
                Dim op As Integer = NextSig(t, k)
                Dim vt As Integer = NextSig(t, op)
                If op >= t.Count OrElse vt >= t.Count Then Throw AdoError(3001, "Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another.")
                Dim v As Object
                If IsP(t, vt, "-") Then vt = NextSig(t, vt) : v = -Val(t(vt).Text) Else v = Nothing
                If v Is Nothing Then
                    Select Case t(vt).Kind
                        Case "n"c : v = Val(t(vt).Text)
                        Case "d"c : v = ParseDate(t(vt).Text)
                        Case "w"c : v = If(t(vt).Text.Equals("NULL", StringComparison.OrdinalIgnoreCase), DBNull.Value, CObj(t(vt).Text))
                        Case Else : v = t(vt).Text
                    End Select
                End If
                r.Add({col, t(op).Text.ToUpperInvariant(), v})
                k = NextSig(t, vt)
                If IsWord(t, k, "AND") Then k = NextSig(t, k)
            End While
            Return r
        End Function

        Private Function Matches(r As Row, crit As List(Of Object())) As Boolean
            For Each c As Object() In crit
                Dim v As Object = r.V(CInt(c(0))), op As String = CStr(c(1)), lit As Object = c(2)
                Dim ok As Boolean
                If IsDBNull(lit) Then
                    ok = If(op = "=", IsDBNull(v), Not IsDBNull(v))
                ElseIf IsDBNull(v) Then
                    ok = False
                ElseIf op = "LIKE" Then
                    ok = CompilerServices.LikeOperator.LikeString(CStr(v), CStr(lit).Replace("%", "*").Replace("_", "?"), CompareMethod.Text)
                Else
                    Dim cmp As Integer = CompareValues(v, lit)
                    Select Case op
                        Case "=" : ok = cmp = 0
                        Case "<>", "!=" : ok = cmp <> 0
                        Case "<" : ok = cmp < 0
                        Case ">" : ok = cmp > 0
                        Case "<=" : ok = cmp <= 0
                        Case ">=" : ok = cmp >= 0
                    End Select
                End If
                If Not ok Then Return False
            Next
            Return True
        End Function

        ' Nulls first, numbers and dates by value, text without regard to case (as Jet sorts).
        Private Shared Function CompareValues(a As Object, b As Object) As Integer
            If IsDBNull(a) OrElse IsDBNull(b) Then Return If(IsDBNull(a), 0, 1) - If(IsDBNull(b), 0, 1)
            If TypeOf a Is Date OrElse TypeOf b Is Date Then
                Dim da As Object = If(TypeOf a Is Date, a, ParseDate(CStr(a))), db As Object = If(TypeOf b Is Date, b, ParseDate(CStr(b)))
                If da IsNot Nothing AndAlso db IsNot Nothing Then Return CDate(da).CompareTo(CDate(db))
            End If
            If (Not TypeOf a Is String OrElse Not TypeOf b Is String) AndAlso IsNumeric(a) AndAlso IsNumeric(b) Then Return CDbl(a).CompareTo(CDbl(b))
            Return String.Compare(CStr(a), CStr(b), CultureInfo.CurrentCulture, CompareOptions.IgnoreCase)
        End Function
    End Class

    Public Class RecordsetClass
        Inherits Recordset
    End Class

    Public Class Fields
        Private ReadOnly _rs As Recordset
        Friend Sub New(rs As Recordset)
            _rs = rs
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _rs.Cols.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Return New Field(_rs, _rs.IndexOf(Index))
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly _rs As Recordset
        Private ReadOnly _i As Integer
        Friend Sub New(rs As Recordset, i As Integer)
            _rs = rs : _i = i
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _rs.Cols(_i).Name
            End Get
        End Property

        Public ReadOnly Property Type As DataTypeEnum
            Get
                Return _rs.Cols(_i).Kind
            End Get
        End Property

        Public ReadOnly Property DefinedSize As Integer
            Get
                Select Case _rs.Cols(_i).Kind
                    Case DataTypeEnum.adVarWChar : Return If(_rs.Cols(_i).Size > 0, _rs.Cols(_i).Size, 255)
                    Case DataTypeEnum.adLongVarWChar, DataTypeEnum.adLongVarBinary : Return 536870910
                    Case DataTypeEnum.adDouble, DataTypeEnum.adDate, DataTypeEnum.adCurrency : Return 8
                    Case DataTypeEnum.adBoolean, DataTypeEnum.adSmallInt : Return 2
                    Case DataTypeEnum.adUnsignedTinyInt : Return 1
                    Case Else : Return 4
                End Select
            End Get
        End Property

        Public Property Value As Object
            Get
                Return _rs.GetValue(_i)
            End Get
            Set(v As Object)
                _rs.SetValue(_i, v)
            End Set
        End Property
    End Class

End Namespace
