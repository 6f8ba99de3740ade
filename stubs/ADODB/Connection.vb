' Stand-in for ADODB.Connection over the Jet OLE DB provider: the .mdb file named by the
' connection string's Data Source is opened as an SQLite file through Mono.Data.Sqlite (the Jet
' password is accepted and not needed), and every statement is rewritten from Jet SQL first.
Imports System.IO
Imports System.Linq.Expressions
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Class Connection
        Friend Db As SqliteConnection
        Friend DataSource As String = ""
        Private ReadOnly _attached As New Dictionary(Of String, String)(StringComparer.Ordinal)

        Public Property ConnectionString As String = ""
        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer

        Shared Sub New()
            For Each t As Type In GetType(Connection).Assembly.GetTypes()
                If t.IsSubclassOf(GetType(SqliteFunction)) AndAlso Not t.IsAbstract Then SqliteFunction.RegisterFunction(t)
            Next
        End Sub

        Public ReadOnly Property State As Integer
            Get
                Return If(Db Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public ReadOnly Property Properties As Properties
            Get
                Return New Properties(Me)
            End Get
        End Property

        Public Sub Open(Optional ConnectionString As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As Integer = -1)
            If Db IsNot Nothing Then Throw OpenError()
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Dim src As String = Nothing, prov As String = ""
            For Each part As String In Me.ConnectionString.Split(";"c)
                Dim eq As Integer = part.IndexOf("="c)
                If eq < 0 Then Continue For
                Dim key As String = part.Substring(0, eq).Trim().ToLowerInvariant()
                If key = "data source" Then src = part.Substring(eq + 1).Trim()
                If key = "provider" OrElse key = "driver" Then prov = part.Substring(eq + 1).Trim()
            Next
            If prov.IndexOf("SQL", StringComparison.OrdinalIgnoreCase) >= 0 Then
                ' The SQL Server store cannot be had here.
                Throw New COMException("[DBNETLIB][ConnectionOpen (Connect()).]SQL Server does not exist or access denied.", -2147467259)
            End If
            If src Is Nothing Then Throw New COMException("[Microsoft][ODBC Driver Manager] Data source name not found and no default driver specified", -2147467259)
            Dim path As String = NativePath(src)
            If Not File.Exists(path) Then Throw New COMException("Could not find file '" & src & "'.", -2147467259)
            Dim c As New SqliteConnection("Data Source=" & path & ";Version=3")
            Try
                c.Open()
                Using cmd As SqliteCommand = c.CreateCommand()
                    cmd.CommandText = "PRAGMA busy_timeout=10000; SELECT count(*) FROM sqlite_master"
                    cmd.ExecuteScalar()
                End Using
            Catch ex As Exception
                c.Dispose()
                If ex.Message.Contains("not a database") OrElse ex.Message.Contains("malformed") Then Throw New COMException("Unrecognized database format '" & src & "'.", -2147467259)
                Throw New COMException("Disk or network error.", -2147467259)
            End Try
            Db = c
            DataSource = src
        End Sub

        Public Sub Close()
            If Db Is Nothing Then Throw ClosedError()
            Db.Dispose()
            Db = Nothing
            _attached.Clear()
        End Sub

        Public Function Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional Options As Integer = -1) As Recordset
            Dim rs As New Recordset
            RecordsAffected = Run(CommandText, Nothing, rs, False)
            Return rs
        End Function

        Public Function OpenSchema(Schema As SchemaEnum, Optional Restrictions As Object = Nothing, Optional SchemaID As Object = Nothing) As Recordset
            Dim rs As New Recordset
            If Db Is Nothing Then Throw ClosedError()
            Using cmd As SqliteCommand = Db.CreateCommand()
                cmd.CommandText = "SELECT NULL AS TABLE_CATALOG, NULL AS TABLE_SCHEMA, name AS TABLE_NAME, CASE type WHEN 'view' THEN 'VIEW' ELSE 'TABLE' END AS TABLE_TYPE FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite\_%' ESCAPE '\' ORDER BY name"
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    rs.Fill(Me, rd, Nothing)
                End Using
            End Using
            Return rs
        End Function

        ' ---- the engine ----

        ' Runs one Jet statement. A row source fills rs (with rowids kept for write-back when
        ' updatable and the source is one table); the result is the count of rows changed.
        Friend Function Run(jet As String, params As List(Of Object), rs As Recordset, updatable As Boolean) As Integer
            If Db Is Nothing Then Throw AdoError(3709, "The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            Try
                Dim t As List(Of Tok) = Tokenize(jet)
                Dim s As Integer = NextSig(t, -1)
                Dim first As String = If(s < t.Count, t(s).Text.ToUpperInvariant(), "")
                Dim ddl As Boolean = first = "CREATE" OrElse first = "ALTER" OrElse first = "DROP"
                Rewrite(t, Me, ddl)
                If ddl Then
                    For Each st As String In DdlStatements(t) : Exec(st, Nothing) : Next
                    Return 0
                End If
                If first = "SELECT" Then
                    Dim into As Integer = TopLevel(t, s, "INTO")
                    If into >= 0 AndAlso (TopLevel(t, s, "FROM") < 0 OrElse into < TopLevel(t, s, "FROM")) Then Return SelectInto(t, into, params)
                    Dim plain As String = Render(t)
                    Dim table As String = If(updatable, OneTable(t, s), Nothing)
                    Try
                        Return Query(Render(t), params, rs, table)
                    Catch ex As SqliteException When table IsNot Nothing AndAlso ex.Message.Contains("rowid")
                        Return Query(plain, params, rs, Nothing)
                    End Try
                End If
                Return Exec(Render(t), params)
            Catch ex As Exception
                Throw JetError(ex, jet, DataSource)
            End Try
        End Function

        Private Function Query(sql As String, params As List(Of Object), rs As Recordset, table As String) As Integer
            Using cmd As SqliteCommand = NewCmd(sql, params), rd As SqliteDataReader = cmd.ExecuteReader()
                If rd.FieldCount = 0 Then Return Math.Max(rd.RecordsAffected, 0)
                rs.Fill(Me, rd, table)
            End Using
            Return 0
        End Function

        Friend Function Exec(sql As String, params As IEnumerable(Of Object)) As Integer
            Using cmd As SqliteCommand = NewCmd(sql, params)
                Return Math.Max(cmd.ExecuteNonQuery(), 0)
            End Using
        End Function

        Private Function NewCmd(sql As String, params As IEnumerable(Of Object)) As SqliteCommand
            Dim cmd As SqliteCommand = Db.CreateCommand()
            cmd.CommandText = sql
            If params IsNot Nothing Then
                For Each p As Object In params
                    cmd.Parameters.Add(New SqliteParameter() With {.Value = ToParam(p)})
                Next
            End If
            Return cmd
        End Function

        ' Index of a keyword at bracket depth 0 after the token s, or -1.
        Private Function TopLevel(t As List(Of Tok), s As Integer, w As String) As Integer
            Dim d As Integer = 0
            For k As Integer = s + 1 To t.Count - 1
                If IsP(t, k, "(") Then d += 1
                If IsP(t, k, ")") Then d -= 1
                If d = 0 AndAlso IsWord(t, k, w) Then Return k
            Next
            Return -1
        End Function

        ' For "SELECT .. FROM one_table [WHERE ..] [ORDER BY ..]": the table, with the rowid added
        ' to the select list so that edits can be written back. Else Nothing.
        Private Function OneTable(t As List(Of Tok), s As Integer) As String
            For Each w As String In {"UNION", "JOIN", "GROUP", "DISTINCT", "DISTINCTROW", "HAVING", "TOP"}
                If TopLevel(t, s, w) >= 0 Then Return Nothing
            Next
            Dim fr As Integer = TopLevel(t, s, "FROM")
            If fr < 0 Then Return Nothing
            ' An aggregate's one row is no row of the table (Jet can't update aggregate queries either).
            For k As Integer = s + 1 To fr - 1
                If IsP(t, NextSig(t, k), "(") AndAlso {"MIN", "MAX", "COUNT", "SUM", "AVG", "FIRST", "LAST"}.Any(Function(f) IsWord(t, k, f)) Then Return Nothing
            Next
            Dim tb As Integer = NextSig(t, fr), te As Integer = tb + 1
            If tb >= t.Count OrElse Not (t(tb).Kind = "w"c OrElse t(tb).Kind = "b"c) Then Return Nothing
            If IsP(t, NextSig(t, tb), ".") Then te = NextSig(t, NextSig(t, tb)) + 1
            Dim af As Integer = NextSig(t, te - 1)
            If af < t.Count AndAlso Not (IsWord(t, af, "WHERE") OrElse IsWord(t, af, "ORDER")) Then Return Nothing
            t.Insert(s + 1, New Tok("w"c, " rowid AS [__rowid__],"))
            Return Render(t, tb + 1, te + 1)
        End Function

        ' SELECT .. INTO t FROM ..: the new table gets the source columns' types, then the rows.
        Private Function SelectInto(t As List(Of Tok), into As Integer, params As List(Of Object)) As Integer
            Dim tt As Integer = NextSig(t, into), te As Integer = tt + 1
            If IsP(t, NextSig(t, tt), ".") Then te = NextSig(t, NextSig(t, tt)) + 1
            Dim target As String = Render(t, tt, te)
            For k As Integer = into To te - 1 : t(k) = New Tok(" "c, " ") : Next
            Dim sel As String = Render(t)
            Dim cols As New List(Of String)
            Using cmd As SqliteCommand = NewCmd(sel, params), rd As SqliteDataReader = cmd.ExecuteReader()
                For i As Integer = 0 To rd.FieldCount - 1
                    Dim decl As String = If(rd.GetDataTypeName(i), "")
                    Dim k As DataTypeEnum = KindOf(decl)
                    If k = DataTypeEnum.adVarWChar OrElse k = DataTypeEnum.adLongVarWChar Then decl &= " COLLATE NOCASE"
                    cols.Add("[" & rd.GetName(i) & "] " & decl)
                Next
            End Using
            Exec("CREATE TABLE " & target & " (" & String.Join(", ", cols) & ")", Nothing)
            Return Exec("INSERT INTO " & target & " " & sel, params)
        End Function

        ' The alias under which another .mdb named in a statement is attached.
        Friend Function AttachAlias(file As String) As String
            Dim p As String = NativePath(file)
            Dim name As String = Nothing
            If _attached.TryGetValue(p, name) Then Return name
            If Not IO.File.Exists(p) Then Throw New COMException("Could not find file '" & file & "'.", -2147467259)
            name = "jetdb" & (_attached.Count + 1).ToString()
            Exec("ATTACH DATABASE ? AS " & name, New Object() {p})
            _attached(p) = name
            Return name
        End Function

        ' Writes back one row of a recordset: an insert (returns the new rowid) or an update.
        Friend Function WriteRow(table As String, names As List(Of String), values As List(Of Object), rowid As Object) As Long
            Dim q As New List(Of String)
            For Each n As String In names : q.Add("[" & n & "]") : Next
            If rowid Is Nothing Then
                If names.Count = 0 Then
                    Exec("INSERT INTO " & table & " DEFAULT VALUES", Nothing)
                Else
                    Exec("INSERT INTO " & table & " (" & String.Join(", ", q) & ") VALUES (" & String.Join(", ", Enumerable.Repeat("?", names.Count)) & ")", values)
                End If
                Using cmd As SqliteCommand = NewCmd("SELECT last_insert_rowid()", Nothing)
                    Return CLng(cmd.ExecuteScalar())
                End Using
            End If
            If names.Count > 0 Then
                Dim v As New List(Of Object)(values) From {rowid}
                Exec("UPDATE " & table & " SET " & String.Join(", ", q.Select(Function(x) x & " = ?")) & " WHERE rowid = ?", v)
            End If
            Return CLng(rowid)
        End Function

        ' The stored values of one row, by column name.
        Friend Function ReadRow(table As String, rowid As Long) As Dictionary(Of String, Object)
            Dim r As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            Using cmd As SqliteCommand = NewCmd("SELECT * FROM " & table & " WHERE rowid = ?", New Object() {rowid}), rd As SqliteDataReader = cmd.ExecuteReader()
                If rd.Read() Then
                    For i As Integer = 0 To rd.FieldCount - 1
                        r(rd.GetName(i)) = FromDb(Raw(rd, i), KindOf(rd.GetDataTypeName(i)))
                    Next
                End If
            End Using
            Return r
        End Function

        ' A value as stored (text, integer, real, blob or null), whatever the column is declared as.
        Private Shared ReadOnly StorageOf As Func(Of SqliteDataReader, Integer, Integer) = MakeStorageOf()

        Private Shared Function MakeStorageOf() As Func(Of SqliteDataReader, Integer, Integer)
            Try
                Dim mi As MethodInfo = GetType(SqliteDataReader).GetMethod("GetSQLiteType", BindingFlags.NonPublic Or BindingFlags.Instance)
                Dim r As ParameterExpression = Expression.Parameter(GetType(SqliteDataReader)), i As ParameterExpression = Expression.Parameter(GetType(Integer))
                Dim body As Expression = Expression.Convert(Expression.Field(Expression.Call(r, mi, i), "Affinity"), GetType(Integer))
                Return Expression.Lambda(Of Func(Of SqliteDataReader, Integer, Integer))(body, r, i).Compile()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Friend Shared Function Raw(rd As SqliteDataReader, i As Integer) As Object
            If StorageOf Is Nothing Then Return rd.GetValue(i)
            Select Case StorageOf(rd, i)
                Case 1 : Return rd.GetInt64(i)
                Case 2 : Return rd.GetDouble(i)
                Case 3 : Return rd.GetString(i)
                Case 5 : Return DBNull.Value
                Case 4
                    Dim b(CInt(rd.GetBytes(i, 0, Nothing, 0, 0)) - 1) As Byte
                    rd.GetBytes(i, 0, b, 0, b.Length)
                    Return b
                Case Else : Return rd.GetValue(i)
            End Select
        End Function
    End Class

    Public Class ConnectionClass
        Inherits Connection
    End Class

    Public Class Properties
        Private ReadOnly _c As Connection
        Friend Sub New(c As Connection)
            _c = c
        End Sub
        Default Public ReadOnly Property Item(Index As Object) As [Property]
            Get
                If String.Equals(CStr(Index), "Data Source", StringComparison.OrdinalIgnoreCase) Then Return New [Property]("Data Source", _c.DataSource)
                Throw AdoError(3265, "Item cannot be found in the collection corresponding to the requested name or ordinal.")
            End Get
        End Property
    End Class

    Public Class [Property]
        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As Object
        Friend Sub New(n As String, v As Object)
            Name = n : Value = v
        End Sub
    End Class

End Namespace
