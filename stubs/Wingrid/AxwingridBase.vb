' Stand-in for the flex-grid ActiveX control AxwingridCAERPV1.Axwingrid (no COM here).
' The forms call the indexed properties both as grid.X(i) and as grid.get_X(i) / grid.set_X(i, v).
' A class can't declare both, so the get_/set_ methods live here and call the properties of
' Axwingrid (warning BC40012 only), which keeps a derived grid's overrides in force.
Imports System.ComponentModel

Namespace AxwingridCAERPV1

    <EditorBrowsable(EditorBrowsableState.Never)>
    Public MustInherit Class AxwingridBase
        Inherits Control

        Private ReadOnly Property Grid() As Axwingrid
            Get
                Return DirectCast(Me, Axwingrid)
            End Get
        End Property

        Public Function get_TextMatrix(ByVal row As Integer, ByVal col As Integer) As String
            Return Grid.TextMatrix(row, col)
        End Function
        Public Sub set_TextMatrix(ByVal row As Integer, ByVal col As Integer, ByVal Value As String)
            Grid.TextMatrix(row, col) = Value
        End Sub

        Public Function get_ColWidth(ByVal Index As Integer) As Integer
            Return Grid.ColWidth(Index)
        End Function
        Public Sub set_ColWidth(ByVal Index As Integer, ByVal Value As Integer)
            Grid.ColWidth(Index) = Value
        End Sub

        Public Function get_RowHeight(ByVal Index As Integer) As Integer
            Return Grid.RowHeight(Index)
        End Function
        Public Sub set_RowHeight(ByVal Index As Integer, ByVal Value As Integer)
            Grid.RowHeight(Index) = Value
        End Sub

        Public Function get_ColAlignment(ByVal Index As Integer) As Short
            Return Grid.ColAlignment(Index)
        End Function
        Public Sub set_ColAlignment(ByVal Index As Integer, ByVal Value As Short)
            Grid.ColAlignment(Index) = Value
        End Sub

        Public Sub set_ColPosition(ByVal Index As Integer, ByVal Value As Integer)
            Grid.ColPosition(Index) = Value
        End Sub
        Public Sub set_RowPosition(ByVal Index As Integer, ByVal Value As Integer)
            Grid.RowPosition(Index) = Value
        End Sub

        Public Function get_MergeRow(ByVal Index As Integer) As Boolean
            Return Grid.MergeRow(Index)
        End Function
        Public Sub set_MergeRow(ByVal Index As Integer, ByVal Value As Boolean)
            Grid.MergeRow(Index) = Value
        End Sub

        Public Function get_ColIsVisible(ByVal Index As Integer) As Boolean
            Return Grid.ColIsVisible(Index)
        End Function

        Public Function get_ScrollBarVisible(ByVal Bar As wingridCAERPV1.ScrollBarsSettings) As Boolean
            Return Grid.ScrollBarVisible(Bar)
        End Function

    End Class

End Namespace
