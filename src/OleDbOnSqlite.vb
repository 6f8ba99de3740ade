' Stand-in for the Jet OLE DB provider behind System.Data.OleDb, which Windows alone has. The two
' readers that open an .mdb through OleDb (the Msg table of OthersMain.mdb, and XML_converter)
' reach the same SQLite files through the ADODB stand-in. A type declared here is taken before
' the framework's of the same name; only the members those readers call are here.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Friend ReadOnly Con As New Global.ADODB.Connection
        Private ReadOnly _connectionString As String

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

        Public Sub Open()
            Con.Open(_connectionString)
        End Sub

        Public Sub Close()
            If Con.State <> 0 Then Con.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly _commandText As String
        Private ReadOnly _connection As OleDbConnection

        Public Sub New(cmdText As String, connection As OleDbConnection)
            _commandText = cmdText
            _connection = connection
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(_connection.Con.Execute(_commandText))
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly _rs As Global.ADODB.Recordset
        Private _started As Boolean

        Friend Sub New(rs As Global.ADODB.Recordset)
            _rs = rs
        End Sub

        Public Function Read() As Boolean
            If _started AndAlso Not _rs.EOF Then _rs.MoveNext()
            _started = True
            Return Not _rs.EOF
        End Function

        Public ReadOnly Property FieldCount As Integer
            Get
                Return _rs.Fields.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return _rs.Fields(ordinal).Value
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return _rs.Fields(name).Value
            End Get
        End Property

        Public Sub Close()
            If _rs.State <> 0 Then _rs.Close()
        End Sub
    End Class

End Namespace
