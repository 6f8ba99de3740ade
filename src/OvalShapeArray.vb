Imports System.ComponentModel

''' <summary>
''' Stand-in, written for the forms that use it: gives each shape an Index property, so shapes with
''' the same name form one indexed array, as LineShapeArray does for lines. The forms fill it with
''' RectangleShapes, so it holds any SimpleShape (oval or rectangle).
''' </summary>
<ProvideProperty("Index", GetType(Microsoft.VisualBasic.PowerPacks.SimpleShape))> _
Friend Class OvalShapeArray
    Inherits Microsoft.VisualBasic.Compatibility.VB6.BaseControlArray
    Implements IExtenderProvider

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.New(Container)
    End Sub

    Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
        If TypeOf Target Is Microsoft.VisualBasic.PowerPacks.SimpleShape Then
            Return BaseCanExtend(Target)
        End If
    End Function

    Public Function GetIndex(ByVal o As Microsoft.VisualBasic.PowerPacks.SimpleShape) As Integer
        GetIndex = BaseGetIndex(o)
    End Function

    Public Sub SetIndex(ByVal o As Microsoft.VisualBasic.PowerPacks.SimpleShape, ByVal Index As Integer)
        BaseSetIndex(o, Index)
    End Sub

    Public Overloads Sub Load(ByVal Index As Integer)
        MyBase.Load(Index)
        ' A new element joins the same shape container as element 0.
        Item(0).Parent.Shapes.Add(Item(Index))
    End Sub

    Public Default ReadOnly Property Item(ByVal Index As Integer) As Microsoft.VisualBasic.PowerPacks.SimpleShape
        Get
            Item = CType(BaseGetItem(Index), Microsoft.VisualBasic.PowerPacks.SimpleShape)
        End Get
    End Property

    Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
    End Sub

    Protected Overrides Function GetControlInstanceType() As System.Type
        Return GetType(Microsoft.VisualBasic.PowerPacks.RectangleShape)
    End Function

End Class
