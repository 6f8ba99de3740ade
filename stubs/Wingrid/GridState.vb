' Stand-in for the saved state of the flex-grid ActiveX control (no COM, no ActiveX here): the
' designed layout that a designer hands to a grid through OcxState. A form's .resx holds it as
' text, such as "Cols=5, FixedCols=0"; a size that is not named keeps the grid's default (2 rows,
' 2 columns, the first of each fixed).
Imports System.ComponentModel
Imports System.Globalization

Namespace AxwingridCAERPV1

    <TypeConverter(GetType(GridStateConverter))>
    Public Class GridState
        Inherits AxHost.State

        Public Rows As Integer = 2
        Public Cols As Integer = 2
        Public FixedRows As Integer = 1
        Public FixedCols As Integer = 1

        Public Sub New()
            MyBase.New(New IO.MemoryStream(), 1, False, Nothing)
        End Sub
    End Class

    Public Class GridStateConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        ' "Name=value" pairs split by commas; the names are those of GridState's sizes.
        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            If Not TypeOf value Is String Then Return MyBase.ConvertFrom(context, culture, value)
            Dim state As New GridState
            For Each pair As String In Split(CStr(value), ",")
                If Trim(pair) = "" Then Continue For
                Dim parts() As String = Split(pair, "=")
                Dim n As Integer = Integer.Parse(Trim(parts(1)), CultureInfo.InvariantCulture)
                Select Case LCase(Trim(parts(0)))
                    Case "rows" : state.Rows = n
                    Case "cols" : state.Cols = n
                    Case "fixedrows" : state.FixedRows = n
                    Case "fixedcols" : state.FixedCols = n
                    Case Else : Throw New FormatException("Unknown grid size: " & pair)
                End Select
            Next
            Return state
        End Function
    End Class

End Namespace
