' Stand-in for ADODB.Command, Parameters and Parameter over the Jet provider: the "?" marks of
' CommandText are bound by position to the appended parameters.
Namespace ADODB

    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText
        Public ReadOnly Property Parameters As New Parameters

        Public Function CreateParameter(Optional Name As String = "", Optional Type As DataTypeEnum = DataTypeEnum.adEmpty, Optional Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional Size As Integer = 0, Optional Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

        Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional Parameters As Object = Nothing, Optional Options As Integer = -1) As Recordset
            If ActiveConnection Is Nothing Then Throw AdoError(3709, "The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            Dim rs As New Recordset
            RecordsAffected = ActiveConnection.Run(CommandText, Me.Parameters.Values(), rs, False)
            Return rs
        End Function
    End Class

    Public Class Parameters
        Private ReadOnly _list As New List(Of Parameter)

        Public Sub Append(Obj As Object)
            _list.Add(DirectCast(Obj, Parameter))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        ' The values in order, converted to the parameters' declared types.
        Friend Function Values() As List(Of Object)
            Dim r As New List(Of Object)
            For Each p As Parameter In _list
                Dim v As Object = p.Value
                If v IsNot Nothing AndAlso Not IsDBNull(v) Then
                    Select Case p.Type
                        Case DataTypeEnum.adVarWChar, DataTypeEnum.adVarChar, DataTypeEnum.adLongVarWChar : v = CStr(v)
                        Case DataTypeEnum.adDouble : v = CDbl(v)
                    End Select
                End If
                r.Add(v)
            Next
            Return r
        End Function
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Type As DataTypeEnum
        Public Property Direction As ParameterDirectionEnum
        Public Property Size As Integer
        Public Property Value As Object
    End Class

End Namespace
