' Provides a VB6-style control array of LineShape controls. It gives each shape an Index extender
' property in the designer and lets code load and unload numbered shapes at run time. The
' inherited BaseControlArray helpers keep the index map, and this class narrows them to LineShape.
' New elements join element 0's container, and the Click event is wired to each shape as it is
' hooked up.
Imports System.ComponentModel

''' <summary>
''' The designer finds GetIndex, SetIndex, ShouldSerializeIndex and ResetIndex by name through this
''' Index attribute.
''' </summary>
<ProvideProperty("Index", GetType(Microsoft.VisualBasic.PowerPacks.LineShape))> _
Friend Class LineShapeArray
    Inherits Microsoft.VisualBasic.Compatibility.VB6.BaseControlArray
    Implements IExtenderProvider

    Public Event Click As EventHandler

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.New(Container)
    End Sub

    Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
        ' Any other target falls through and returns the default False.
        If TypeOf Target Is Microsoft.VisualBasic.PowerPacks.LineShape Then
            Return BaseCanExtend(Target)
        End If
    End Function

    Public Function GetIndex(ByVal o As Microsoft.VisualBasic.PowerPacks.LineShape) As Integer
        GetIndex = BaseGetIndex(o)
    End Function

    Public Sub SetIndex(ByVal o As Microsoft.VisualBasic.PowerPacks.LineShape, ByVal Index As Integer)
        BaseSetIndex(o, Index)
    End Sub

    Public Function ShouldSerializeIndex(ByVal o As Microsoft.VisualBasic.PowerPacks.LineShape) As Boolean
        ShouldSerializeIndex = BaseShouldSerializeIndex(o)
    End Function

    Public Sub ResetIndex(ByVal o As Microsoft.VisualBasic.PowerPacks.LineShape)
        BaseResetIndex(o)
    End Sub
    Public Overloads Sub Load(ByVal Index As Integer)
        MyBase.Load(Index)
        ' Needs element 0 to exist and already have a Parent, because the new shape is added to
        ' that same Parent's Shapes collection.
        DirectCast(Item(0), Microsoft.VisualBasic.PowerPacks.Shape).Parent.Shapes.Add(DirectCast(Item(Index), Microsoft.VisualBasic.PowerPacks.Shape))

    End Sub
    Public Overloads Sub Unload(ByVal Index As Integer)
        ' The shape leaves its container before the base unload, while Item(Index) can still
        ' return it.
        DirectCast(Item(0), Microsoft.VisualBasic.PowerPacks.Shape).Parent.Shapes.Remove(DirectCast(Item(Index), Microsoft.VisualBasic.PowerPacks.Shape))
        MyBase.Unload(Index)
    End Sub
    Public Default ReadOnly Property Item(ByVal Index As Integer) As Microsoft.VisualBasic.PowerPacks.LineShape
        Get
            Item = CType(BaseGetItem(Index), Microsoft.VisualBasic.PowerPacks.LineShape)
        End Get
    End Property

    Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
        Dim ctl As Microsoft.VisualBasic.PowerPacks.LineShape = CType(o, Microsoft.VisualBasic.PowerPacks.LineShape)
        ' ClickEvent is the delegate behind Click and is Nothing while nobody subscribes, so a
        ' shape hooked up then gets no handler.
        If Not IsNothing(ClickEvent) Then AddHandler CType(ctl, Microsoft.VisualBasic.PowerPacks.Shape).Click, ClickEvent
    End Sub

    Protected Overrides Function GetControlInstanceType() As System.Type
        Return GetType(Microsoft.VisualBasic.PowerPacks.LineShape)
    End Function

End Class
