' Stand-in for the Jet engine behind ADODB: rewrites the Jet SQL the program writes into SQLite
' SQL, maps column types both ways, and raises errors with the numbers and texts Jet and ADO give,
' because callers test Err.Number and search Err.Description.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace ADODB

    Friend Class Tok
        Public Kind As Char       ' w word, n number, s string, b [bracket], d #date#, p punctuation, ' ' space, ? parameter
        Public Text As String
        Public NoCase As Boolean  ' append COLLATE NOCASE
        Public Sub New(k As Char, t As String)
            Kind = k : Text = t
        End Sub
        Public Overrides Function ToString() As String
            Select Case Kind
                Case "s"c, "d"c : Return "'" & Text.Replace("'", "''") & "'" & If(NoCase, " COLLATE NOCASE", "")
                Case "b"c : Return "[" & Text & "]"
                Case "?"c : Return "?" & If(NoCase, " COLLATE NOCASE", "")
                Case Else : Return Text
            End Select
        End Function
    End Class

    Friend Module JetSql

        Friend Const AdoBase As Integer = &H800A0000

        ' Column kinds, by ADO type number.
        Friend Function KindOf(decl As String) As DataTypeEnum
            Dim u As String = If(decl, "").ToUpperInvariant()
            If u = "" Then Return DataTypeEnum.adEmpty
            If u.Contains("LONGTEXT") OrElse u.Contains("MEMO") OrElse u.Contains("NOTE") OrElse u.Contains("LONGCHAR") OrElse u.Contains("CLOB") Then Return DataTypeEnum.adLongVarWChar
            If u.Contains("CHAR") OrElse u.Contains("TEXT") OrElse u.Contains("STRING") Then Return DataTypeEnum.adVarWChar
            If u.Contains("YESNO") OrElse u.StartsWith("BIT") OrElse u.Contains("BOOL") OrElse u.Contains("LOGICAL") Then Return DataTypeEnum.adBoolean
            If u.Contains("DATE") OrElse u.Contains("TIME") Then Return DataTypeEnum.adDate
            If u.Contains("TINYINT") OrElse u = "BYTE" Then Return DataTypeEnum.adUnsignedTinyInt
            If u.Contains("SMALLINT") OrElse u = "SHORT" Then Return DataTypeEnum.adSmallInt
            If u.Contains("INT") OrElse u.Contains("LONG") OrElse u.Contains("COUNTER") OrElse u.Contains("AUTOINC") Then Return DataTypeEnum.adInteger
            If u.Contains("CURRENCY") OrElse u.Contains("MONEY") Then Return DataTypeEnum.adCurrency
            If u = "SINGLE" OrElse u = "REAL" Then Return DataTypeEnum.adSingle
            If u.Contains("DOUB") OrElse u.Contains("FLOA") OrElse u.Contains("NUM") OrElse u.Contains("DEC") Then Return DataTypeEnum.adDouble
            If u.Contains("BLOB") OrElse u.Contains("BINARY") OrElse u.Contains("OLE") OrElse u.Contains("IMAGE") Then Return DataTypeEnum.adLongVarBinary
            Return DataTypeEnum.adEmpty
        End Function

        ' A Jet column type (and its size) as SQLite DDL. Text keeps Jet's case-blind compare.
        Private Function MapType(w As String, size As String) As String
            Select Case w.ToUpperInvariant()
                Case "TEXT", "VARCHAR", "CHAR", "NVARCHAR", "NCHAR", "STRING", "ALPHANUMERIC", "CHARACTER"
                    Return "VARCHAR(" & If(size = "", "255", size) & ") COLLATE NOCASE"
                Case "MEMO", "LONGTEXT", "LONGCHAR", "NOTE", "NTEXT"
                    Return "LONGTEXT COLLATE NOCASE"
                Case "COUNTER", "AUTOINCREMENT", "IDENTITY"
                    Return "INTEGER PRIMARY KEY AUTOINCREMENT"
                Case "YESNO", "BIT", "LOGICAL", "LOGICAL1", "BOOLEAN" : Return "YESNO"
                Case "CURRENCY", "MONEY" : Return "CURRENCY"
                Case "DOUBLE", "FLOAT", "FLOAT8", "NUMBER", "NUMERIC", "DECIMAL" : Return "DOUBLE"
                Case "SINGLE", "REAL", "FLOAT4", "IEEESINGLE" : Return "REAL"
                Case "LONG", "INTEGER", "INT", "INTEGER4" : Return "INTEGER"
                Case "SHORT", "SMALLINT", "INTEGER2" : Return "SMALLINT"
                Case "BYTE", "TINYINT", "INTEGER1" : Return "TINYINT"
                Case "DATETIME", "DATE", "TIME", "TIMESTAMP" : Return "DATETIME"
                Case "OLEOBJECT", "LONGBINARY", "BINARY", "VARBINARY", "IMAGE", "GENERAL" : Return "BLOB"
                Case Else : Return w & If(size = "", "", "(" & size & ")")
            End Select
        End Function

        ' ---- tokens ----

        Friend Function Tokenize(sql As String) As List(Of Tok)
            Dim r As New List(Of Tok)
            Dim i As Integer = 0, n As Integer = sql.Length
            While i < n
                Dim c As Char = sql(i), j As Integer = i + 1
                If Char.IsWhiteSpace(c) Then
                    While j < n AndAlso Char.IsWhiteSpace(sql(j)) : j += 1 : End While
                    r.Add(New Tok(" "c, " "))
                ElseIf c = "'"c OrElse c = """"c Then
                    Dim sb As New StringBuilder
                    While j < n
                        If sql(j) = c Then
                            If j + 1 < n AndAlso sql(j + 1) = c Then sb.Append(c) : j += 2 : Continue While
                            j += 1 : Exit While
                        End If
                        sb.Append(sql(j)) : j += 1
                    End While
                    r.Add(New Tok("s"c, sb.ToString()))
                ElseIf c = "["c Then
                    Dim e As Integer = sql.IndexOf("]"c, j)
                    If e < 0 Then e = n
                    r.Add(New Tok("b"c, sql.Substring(j, e - j)))
                    j = Math.Min(e + 1, n)
                ElseIf c = "#"c AndAlso sql.IndexOf("#"c, j) > j AndAlso ParseDate(sql.Substring(j, sql.IndexOf("#"c, j) - j), True) IsNot Nothing Then
                    Dim e As Integer = sql.IndexOf("#"c, j)
                    r.Add(New Tok("d"c, IsoDate(CDate(ParseDate(sql.Substring(j, e - j), True)))))
                    j = e + 1
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso j < n AndAlso Char.IsDigit(sql(j))) Then
                    While j < n AndAlso (Char.IsDigit(sql(j)) OrElse sql(j) = "."c) : j += 1 : End While
                    If j < n AndAlso (Char.IsLetter(sql(j)) OrElse sql(j) = "_"c) Then
                        While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c) : j += 1 : End While
                        r.Add(New Tok("b"c, sql.Substring(i, j - i)))   ' a name such as 234setting
                    Else
                        r.Add(New Tok("n"c, sql.Substring(i, j - i)))
                    End If
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "$"c) : j += 1 : End While
                    r.Add(New Tok("w"c, sql.Substring(i, j - i)))
                ElseIf c = "?"c Then
                    r.Add(New Tok("?"c, "?"))
                Else
                    Dim two As String = If(j < n, sql.Substring(i, 2), "")
                    If two = "<=" OrElse two = ">=" OrElse two = "<>" OrElse two = "!=" OrElse two = "||" Then j += 1
                    r.Add(New Tok("p"c, sql.Substring(i, j - i)))
                End If
                i = j
            End While
            Return r
        End Function

        Friend Function Render(t As List(Of Tok), Optional from As Integer = 0, Optional upto As Integer = -1) As String
            Dim sb As New StringBuilder
            If upto < 0 Then upto = t.Count
            For k As Integer = from To upto - 1 : sb.Append(t(k).ToString()) : Next
            Return sb.ToString().Trim()
        End Function

        Friend Function NextSig(t As List(Of Tok), i As Integer) As Integer
            Dim k As Integer = i + 1
            While k < t.Count AndAlso (t(k).Kind = " "c OrElse (t(k).Text = "" AndAlso t(k).Kind <> "s"c)) : k += 1 : End While
            Return k
        End Function

        Friend Function PrevSig(t As List(Of Tok), i As Integer) As Integer
            Dim k As Integer = i - 1
            While k >= 0 AndAlso (t(k).Kind = " "c OrElse (t(k).Text = "" AndAlso t(k).Kind <> "s"c)) : k -= 1 : End While
            Return k
        End Function

        Friend Function IsWord(t As List(Of Tok), i As Integer, w As String) As Boolean
            Return i >= 0 AndAlso i < t.Count AndAlso t(i).Kind = "w"c AndAlso String.Equals(t(i).Text, w, StringComparison.OrdinalIgnoreCase)
        End Function

        Friend Function IsP(t As List(Of Tok), i As Integer, p As String) As Boolean
            Return i >= 0 AndAlso i < t.Count AndAlso t(i).Kind = "p"c AndAlso t(i).Text = p
        End Function

        ' Index of the bracket that closes the one at i.
        Friend Function Closing(t As List(Of Tok), i As Integer) As Integer
            Dim d As Integer = 0
            For k As Integer = i To t.Count - 1
                If IsP(t, k, "(") Then d += 1
                If IsP(t, k, ")") Then d -= 1 : If d = 0 Then Return k
            Next
            Return t.Count - 1
        End Function

        ' ---- Jet SQL to SQLite, token by token ----

        Private ReadOnly StrFns As New HashSet(Of String)({"TRIM", "LTRIM", "RTRIM", "UCASE", "LCASE", "MID", "LEFT", "RIGHT", "FORMAT", "CSTR"}, StringComparer.OrdinalIgnoreCase)

        Friend Sub Rewrite(t As List(Of Tok), con As Connection, ddl As Boolean)
            Dim k As Integer = NextSig(t, -1)
            If IsWord(t, k, "UPDATE") Then
                ' UPDATE t SET t.col = ..: SQLite takes the column name alone.
                Dim d As Integer = 0
                k = NextSig(t, k)
                While k < t.Count AndAlso Not (d = 0 AndAlso IsWord(t, k, "WHERE"))
                    If IsP(t, k, "(") Then d += 1
                    If IsP(t, k, ")") Then d -= 1
                    If d = 0 AndAlso (IsWord(t, k, "SET") OrElse IsP(t, k, ",")) Then
                        Dim a As Integer = NextSig(t, k), dot As Integer = NextSig(t, a)
                        If IsP(t, dot, ".") AndAlso IsP(t, NextSig(t, NextSig(t, dot)), "=") Then t(a) = New Tok(" "c, "") : t(dot).Text = ""
                    End If
                    k = NextSig(t, k)
                End While
            End If
            k = 0
            While k < t.Count
                Dim tk As Tok = t(k)
                Select Case tk.Kind
                    Case "b"c
                        ' [C:\x\other.mdb;PWD=..].table: the other file, attached under an alias.
                        If IsP(t, NextSig(t, k), ".") AndAlso (tk.Text.IndexOf(".mdb", StringComparison.OrdinalIgnoreCase) >= 0 OrElse tk.Text.Contains(";")) Then
                            tk.Kind = "w"c : tk.Text = con.AttachAlias(tk.Text.Split(";"c)(0).Trim())
                        End If
                    Case "w"c
                        Dim u As String = tk.Text.ToUpperInvariant()
                        Dim nx As Integer = NextSig(t, k), pv As Integer = PrevSig(t, k)
                        If u = "ISNULL" AndAlso IsP(t, nx, "(") Then
                            tk.Text = "("
                            t.Insert(Closing(t, nx) + 1, New Tok("p"c, " IS NULL)"))
                        ElseIf (u = "INDEX" AndAlso Not (IsWord(t, pv, "CREATE") OrElse IsWord(t, pv, "UNIQUE") OrElse IsWord(t, pv, "DROP"))) _
                            OrElse (u = "VALUES" AndAlso Not IsP(t, nx, "(")) OrElse (u = "DEFAULT" AndAlso Not ddl) Then
                            tk.Kind = "b"c                       ' column names SQLite reserves
                        ElseIf (u = "LEFT" OrElse u = "RIGHT") AndAlso IsP(t, nx, "(") Then
                            tk.Text = "jet_" & u                 ' SQLite reads LEFT( and RIGHT( as joins
                        ElseIf u = "DELETE" AndAlso IsP(t, nx, "*") Then
                            t(nx).Text = ""
                        End If
                    Case "p"c
                        ' Jet's + joins text as & does, as in ',' + trim(x) + ','.
                        Dim pv As Integer = PrevSig(t, k), nx As Integer = NextSig(t, k)
                        If tk.Text = "&" OrElse (tk.Text = "+" AndAlso ((pv >= 0 AndAlso t(pv).Kind = "s"c) OrElse (nx < t.Count AndAlso t(nx).Kind = "s"c))) Then tk.Text = "||"
                    Case "s"c, "?"c, "d"c
                        tk.NoCase = Not ddl
                    Case "n"c
                        ' trim(pin_cd) = 560001: Jet compares the text with the number's text.
                        Dim op As Integer = PrevSig(t, k)
                        If op >= 0 AndAlso t(op).Kind = "p"c AndAlso "=|<>|<|>|<=|>=|!=".Split("|"c).Contains(t(op).Text) Then
                            Dim cl As Integer = PrevSig(t, op)
                            If IsP(t, cl, ")") Then
                                Dim d As Integer = 0, o As Integer = cl
                                While o >= 0
                                    If IsP(t, o, ")") Then d += 1
                                    If IsP(t, o, "(") Then d -= 1 : If d = 0 Then Exit While
                                    o -= 1
                                End While
                                Dim fn As Integer = PrevSig(t, o)
                                If fn >= 0 AndAlso t(fn).Kind = "w"c AndAlso StrFns.Contains(t(fn).Text) Then tk.Kind = "s"c : tk.NoCase = Not ddl
                            End If
                        End If
                End Select
                k += 1
            End While
        End Sub

        ' Jet DDL as SQLite statements: CREATE TABLE with Jet types, ALTER TABLE adding or dropping
        ' several columns (one statement each), ALTER COLUMN (nothing to do: SQLite types are loose).
        Friend Function DdlStatements(t As List(Of Tok)) As List(Of String)
            Dim r As New List(Of String)
            Dim s As Integer = NextSig(t, -1)
            Dim tb As Integer = NextSig(t, NextSig(t, s))     ' table name
            If IsWord(t, s, "CREATE") AndAlso IsWord(t, NextSig(t, s), "TABLE") Then
                Dim op As Integer = NextSig(t, tb)
                If Not IsP(t, op, "(") Then r.Add(Render(t)) : Return r
                Dim cp As Integer = Closing(t, op)
                Dim defs As New List(Of String)
                For Each d In SplitTop(t, op + 1, cp) : defs.Add(ColumnDef(t, d(0), d(1))) : Next
                r.Add("CREATE TABLE " & Render(t, tb, tb + 1) & " (" & String.Join(", ", defs) & ")")
            ElseIf IsWord(t, s, "ALTER") AndAlso IsWord(t, NextSig(t, s), "TABLE") Then
                Dim act As Integer = NextSig(t, tb)
                Dim a As Integer = act
                If IsWord(t, NextSig(t, act), "COLUMN") Then a = NextSig(t, act)
                Dim head As String = "ALTER TABLE " & Render(t, tb, tb + 1)
                If IsWord(t, act, "ADD") Then
                    For Each d In SplitTop(t, a + 1, t.Count)
                        r.Add(head & " ADD COLUMN " & ColumnDef(t, d(0), d(1)))
                    Next
                ElseIf IsWord(t, act, "DROP") Then
                    For Each d In SplitTop(t, a + 1, t.Count)
                        r.Add(head & " DROP COLUMN " & Render(t, d(0), d(1)))
                    Next
                ElseIf Not IsWord(t, act, "ALTER") Then
                    r.Add(Render(t))
                End If
            Else
                r.Add(Render(t))
            End If
            Return r
        End Function

        ' Comma-separated parts of t(from..upto-1) at bracket depth 0, as (start, end) pairs.
        Private Function SplitTop(t As List(Of Tok), from As Integer, upto As Integer) As List(Of Integer())
            Dim r As New List(Of Integer()), d As Integer = 0, st As Integer = from
            For k As Integer = from To upto - 1
                If IsP(t, k, "(") Then d += 1
                If IsP(t, k, ")") Then d -= 1
                If d = 0 AndAlso (IsP(t, k, ",") OrElse IsP(t, k, ";")) Then r.Add({st, k}) : st = k + 1
            Next
            If Render(t, st, upto) <> "" Then r.Add({st, upto})
            Return r
        End Function

        Private Function ColumnDef(t As List(Of Tok), from As Integer, upto As Integer) As String
            Dim nm As Integer = NextSig(t, from - 1)
            Dim ty As Integer = NextSig(t, nm)
            If ty >= upto OrElse t(ty).Kind <> "w"c Then Return Render(t, from, upto)
            Dim size As String = "", rest As Integer = ty + 1
            If IsP(t, NextSig(t, ty), "(") Then
                Dim cp As Integer = Closing(t, NextSig(t, ty))
                size = Render(t, NextSig(t, ty) + 1, cp) : rest = cp + 1
            End If
            Dim typ As String = MapType(t(ty).Text, size)
            Dim tail As String = Render(t, rest, upto)
            If typ.Contains("PRIMARY KEY") Then tail = System.Text.RegularExpressions.Regex.Replace(tail, "\bPRIMARY\s+KEY\b", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Return (t(nm).ToString() & " " & typ & " " & tail).Trim()
        End Function

        ' ---- values ----

        Friend Function IsoDate(d As Date) As String
            Return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        Private ReadOnly DateForms() As String = {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "dd-MMM-yyyy", "dd-MMM-yyyy HH:mm:ss", "dd-MMM-yyyy hh:mm:ss tt", "dd-MMM-yyyy hh:mm:ss"}

        ' A date in text, or Nothing. A #literal# is month first, as Jet reads it.
        Friend Function ParseDate(s As String, Optional literal As Boolean = False) As Object
            Dim d As Date
            s = s.Trim()
            If s = "" Then Return Nothing
            If DateTime.TryParseExact(s, DateForms, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
            If Not literal AndAlso DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
            If DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
            Return Nothing
        End Function

        ' A value as it goes into a column of the given kind, converted as Jet converts it.
        Friend Function ToDb(v As Object, kind As DataTypeEnum) As Object
            If v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
            Select Case kind
                Case DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar
                    Return CStr(v)
                Case DataTypeEnum.adBoolean
                    Try : Return If(CBool(v), 1L, 0L) : Catch : Return v : End Try
                Case DataTypeEnum.adDate
                    If TypeOf v Is String Then
                        Dim d As Object = ParseDate(CStr(v))
                        Return If(d Is Nothing, v, IsoDate(CDate(d)))
                    End If
                Case DataTypeEnum.adInteger, DataTypeEnum.adSmallInt, DataTypeEnum.adUnsignedTinyInt
                    If TypeOf v Is Boolean Then Return CLng(v)
                    If TypeOf v Is String AndAlso IsNumeric(v) Then Return If(CDbl(v) = Math.Floor(CDbl(v)), CLng(v), CDbl(v))
                Case DataTypeEnum.adDouble, DataTypeEnum.adSingle, DataTypeEnum.adCurrency
                    If TypeOf v Is Boolean OrElse (TypeOf v Is String AndAlso IsNumeric(v)) Then Return CDbl(v)
            End Select
            Return ToParam(v)
        End Function

        ' A .NET value as SQLite takes it.
        Friend Function ToParam(v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is Date Then Return IsoDate(CDate(v))
            If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
            If TypeOf v Is Decimal OrElse TypeOf v Is Single Then Return CDbl(v)
            If TypeOf v Is Char Then Return CStr(v)
            Return v
        End Function

        ' A stored value as Jet hands it out for a column of the given kind.
        Friend Function FromDb(v As Object, kind As DataTypeEnum) As Object
            If v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
            Select Case kind
                Case DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar
                    If TypeOf v Is Double Then Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
                    If Not TypeOf v Is Byte() Then Return CStr(v)
                Case DataTypeEnum.adBoolean
                    If TypeOf v Is Long OrElse TypeOf v Is Double Then Return CDbl(v) <> 0
                    If TypeOf v Is String Then
                        Dim b As Boolean
                        If Boolean.TryParse(CStr(v), b) Then Return b
                        If IsNumeric(v) Then Return CDbl(v) <> 0
                    End If
                Case DataTypeEnum.adDate
                    If TypeOf v Is String Then
                        Dim d As Object = ParseDate(CStr(v))
                        If d IsNot Nothing Then Return d
                    ElseIf TypeOf v Is Double Then
                        Return Date.FromOADate(CDbl(v))
                    End If
                Case DataTypeEnum.adDouble, DataTypeEnum.adCurrency, DataTypeEnum.adSingle
                    If TypeOf v Is Long Then Return CDbl(v)
            End Select
            If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then Return CInt(v)
            Return v
        End Function

        ' ---- paths ----

        ' A Windows path the program hands in, as a path here: "\" becomes "/", and a name that
        ' differs only in case from one on disk is taken as that one (Windows ignores case).
        Friend Function NativePath(p As String) As String
            If p Is Nothing Then Return ""
            p = p.Trim().Trim(""""c)
            If Path.DirectorySeparatorChar = "\"c Then Return p
            p = p.Replace("\"c, "/"c)
            If p = "" OrElse File.Exists(p) OrElse Directory.Exists(p) Then Return p
            Try
                Dim parts() As String = p.Split("/"c)
                Dim cur As String = parts(0)
                For i As Integer = 1 To parts.Length - 1
                    Dim parent As String = If(cur = "", "/", cur)
                    Dim nxt As String = cur & "/" & parts(i)
                    If parts(i) <> "" AndAlso Not File.Exists(nxt) AndAlso Not Directory.Exists(nxt) AndAlso Directory.Exists(parent) Then
                        For Each entry As String In Directory.EnumerateFileSystemEntries(parent)
                            If String.Equals(Path.GetFileName(entry), parts(i), StringComparison.OrdinalIgnoreCase) Then nxt = cur & "/" & Path.GetFileName(entry) : Exit For
                        Next
                    End If
                    cur = nxt
                Next
                Return cur
            Catch ex As Exception
                Return p
            End Try
        End Function

        ' ---- errors ----

        ' An error as ADO raises it (Err.Number is the low word of 0x800Axxxx).
        Friend Function AdoError(code As Integer, msg As String) As COMException
            Return New COMException(msg, AdoBase Or code)
        End Function

        Friend Function NoCurrentRecord() As COMException
            Return AdoError(3021, "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
        End Function

        Friend Function ClosedError() As COMException
            Return AdoError(3704, "Operation is not allowed when the object is closed.")
        End Function

        Friend Function OpenError() As COMException
            Return AdoError(3705, "Operation is not allowed when the object is open.")
        End Function

        Friend Function NotUpdatable() As COMException
            Return AdoError(3251, "Current Recordset does not support updating. This may be a limitation of the provider, or of the selected locktype.")
        End Function

        ' An SQLite failure as the Jet engine reports it.
        Friend Function JetError(ex As Exception, sql As String, file As String) As COMException
            If TypeOf ex Is COMException Then Return DirectCast(ex, COMException)
            Dim m As String = ex.Message
            Dim nm As String = After(m, "no such table:")
            If nm IsNot Nothing Then
                If nm.Contains(".") Then nm = nm.Substring(nm.LastIndexOf("."c) + 1)
                If sql.TrimStart().StartsWith("insert", StringComparison.OrdinalIgnoreCase) Then Return New COMException("Could not find output table '" & nm & "'.", -2147217865)
                Return New COMException("The Microsoft Jet database engine cannot find the input table or query '" & nm & "'.  Make sure it exists and that its name is spelled correctly.", -2147217865)
            End If
            If After(m, "no such column:") IsNot Nothing Then Return New COMException("No value given for one or more required parameters.", -2147217904)
            nm = After(m, "no such function:")
            If nm IsNot Nothing Then Return New COMException("Undefined function '" & nm & "' in expression.", -2147217900)
            nm = After(m, "duplicate column name:")
            If nm IsNot Nothing Then Return New COMException("Field '" & nm & "' already exists in table.", -2147217900)
            If m.Contains("already exists") Then Return New COMException("Table '" & Between(m, "table ", " already") & "' already exists.", -2147217900)
            If m.Contains("readonly") OrElse m.Contains("read-only") Then Return New COMException("Cannot update.  Database or object is read-only.", -2147217911)
            If m.Contains("do not have the same number of result columns") Then Return New COMException("The number of columns in the two selected tables or queries of a union query do not match.", -2147467259)
            If m.Contains("UNIQUE constraint") Then Return New COMException("The changes you requested to the table were not successful because they would create duplicate values in the index, primary key, or relationship.  Change the data in the field or fields that contain duplicate data, remove the index, or redefine the index to permit duplicate entries and try again.", -2147467259)
            If m.Contains("NOT NULL constraint") Then Return New COMException("Field '" & Between(m, "failed: ", vbNullChar) & "' cannot contain a Null value because the Required property for this field is set to True.  Enter a value in this field.", -2147467259)
            If m.Contains("not a database") OrElse m.Contains("malformed") Then Return New COMException("Unrecognized database format '" & file & "'.", -2147467259)
            If m.Contains("locked") OrElse m.Contains("busy") Then Return New COMException("Could not update; currently locked.", -2147467259)
            If m.Contains("disk I/O") OrElse m.Contains("unable to open") Then Return New COMException("Disk or network error.", -2147467259)
            If m.Contains("atatype mismatch") OrElse m.Contains("ata type mismatch") Then Return New COMException("Data type mismatch in criteria expression.", -2147217913)
            If m.Contains("syntax error") OrElse m.Contains("incomplete input") Then Return New COMException("Syntax error in query expression '" & sql & "'.", -2147217900)
            Return New COMException(m, -2147467259)
        End Function

        Private Function After(m As String, key As String) As String
            Dim i As Integer = m.IndexOf(key, StringComparison.Ordinal)
            If i < 0 Then Return Nothing
            Return m.Substring(i + key.Length).Trim().Split({vbCr, vbLf}, StringSplitOptions.None)(0).Trim()
        End Function

        Private Function Between(m As String, a As String, b As String) As String
            Dim i As Integer = m.IndexOf(a, StringComparison.Ordinal)
            If i < 0 Then Return ""
            i += a.Length
            Dim e As Integer = m.IndexOf(b, i, StringComparison.Ordinal)
            Return If(e < 0, m.Substring(i), m.Substring(i, e - i)).Trim()
        End Function

    End Module

End Namespace
