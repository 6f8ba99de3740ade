' Stand-in for the control arrays of Microsoft.VisualBasic.Compatibility.VB6 (VB6 upgrade library, not
' to be had here): controls held by index, loaded and unloaded at run time, and their events
' raised by the array with the element as sender.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public MustInherit Class BaseControlArray
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly elements As New SortedList(Of Short, Object)
        Private ReadOnly hooked As New List(Of Object)
        ' The elements Load made; VB6 unloads only these, not those the designer made.
        Private ReadOnly loaded As New List(Of Object)
        Private initializing As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            Me.New()
            If Container IsNot Nothing Then Container.Add(Me)
        End Sub

        Protected MustOverride Function GetControlInstanceType() As Type

        ' Attaches the array's events to element o; called once for each element.
        Protected Overridable Sub HookUpControlEvents(ByVal o As Object)
        End Sub

        Protected Function BaseCanExtend(ByVal Target As Object) As Boolean
            Return GetControlInstanceType().IsInstanceOfType(Target)
        End Function

        Protected Function BaseGetIndex(ByVal o As Object) As Short
            Dim i As Integer = elements.IndexOfValue(o)
            Return If(i < 0, -1S, elements.Keys(i))
        End Function

        Protected Sub BaseSetIndex(ByVal o As Object, ByVal Index As Short, Optional ByVal fIsDynamic As Boolean = False)
            BaseResetIndex(o)
            elements(Index) = o
            ' While the designer initialises the form, the form's handlers join at EndInit.
            If Not initializing Then Hook(o)
        End Sub

        Protected Function BaseShouldSerializeIndex(ByVal o As Object) As Boolean
            Return elements.ContainsValue(o)
        End Function

        Protected Sub BaseResetIndex(ByVal o As Object)
            Dim i As Integer = elements.IndexOfValue(o)
            If i >= 0 Then elements.RemoveAt(i)
        End Sub

        Protected Function BaseGetItem(ByVal Index As Short) As Object
            Dim o As Object = Nothing
            If Not elements.TryGetValue(Index, o) Then Throw New IndexOutOfRangeException("Control array element '" & Index & "' doesn't exist")
            Return o
        End Function

        Private Sub Hook(ByVal o As Object)
            If hooked.Contains(o) Then Return
            hooked.Add(o)
            HookUpControlEvents(o)
        End Sub

        Public ReadOnly Property Count As Short
            Get
                Return CShort(elements.Count)
            End Get
        End Property

        Public ReadOnly Property LBound As Short
            Get
                Return If(elements.Count = 0, 0S, elements.Keys(0))
            End Get
        End Property

        Public ReadOnly Property UBound As Short
            Get
                Return If(elements.Count = 0, -1S, elements.Keys(elements.Count - 1))
            End Get
        End Property

        ''' <summary>VB6 Load: a new, hidden element copying the lowest element's settings, in the
        ''' same container.</summary>
        Public Sub Load(ByVal Index As Integer)
            If elements.ContainsKey(CShort(Index)) Then Throw New InvalidOperationException("Object already loaded")
            Dim model As Object = elements.Values(0)
            Dim o As Object = Activator.CreateInstance(GetControlInstanceType())
            Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(model)
            ' The settings the designer would write for the model element; one that won't copy is left.
            For Each p As PropertyDescriptor In props
                If p.IsReadOnly OrElse Not p.IsBrowsable OrElse p.Name = "Visible" OrElse p.Name = "TabIndex" OrElse
                   p.SerializationVisibility <> DesignerSerializationVisibility.Visible Then Continue For
                Try
                    If p.ShouldSerializeValue(model) Then p.SetValue(o, p.GetValue(model))
                Catch ex As Exception
                End Try
            Next
            ' As in VB6 the element has the array's name and stays hidden until shown.
            If props("Name") IsNot Nothing Then props("Name").SetValue(o, props("Name").GetValue(model))
            If props("Visible") IsNot Nothing Then props("Visible").SetValue(o, False)
            If TypeOf o Is Control AndAlso DirectCast(model, Control).Parent IsNot Nothing Then
                DirectCast(model, Control).Parent.Controls.Add(DirectCast(o, Control))
                DirectCast(o, Control).BringToFront()
            ElseIf TypeOf o Is ToolStripItem AndAlso DirectCast(model, ToolStripItem).Owner IsNot Nothing Then
                ' After the last element, in the same menu.
                Dim items As ToolStripItemCollection = DirectCast(model, ToolStripItem).Owner.Items
                items.Insert(items.IndexOf(DirectCast(elements.Values(elements.Count - 1), ToolStripItem)) + 1, DirectCast(o, ToolStripItem))
            End If
            BaseSetIndex(o, CShort(Index))
            loaded.Add(o)
        End Sub

        Public Sub Unload(ByVal Index As Integer)
            Dim o As Object = BaseGetItem(CShort(Index))
            If Not loaded.Remove(o) Then Err.Raise(362, , "Can't unload controls created at design time")
            BaseResetIndex(o)
            hooked.Remove(o)
            ' Disposing a control or menu item takes it off its form or menu too.
            If TypeOf o Is IDisposable Then DirectCast(o, IDisposable).Dispose()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initializing = False
            For Each o As Object In elements.Values
                Hook(o)
            Next
        End Sub
    End Class

    Public MustInherit Class BaseOcxArray
        Inherits BaseControlArray

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    ''' <summary>The typed part shared by the arrays below: Item, GetIndex and SetIndex.</summary>
    Public MustInherit Class ControlArray(Of T)
        Inherits BaseControlArray

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As T
            Get
                Return DirectCast(BaseGetItem(Index), T)
            End Get
        End Property

        Public Function GetIndex(ByVal o As T) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As T, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(T)
        End Function
    End Class

    Public Class ToolStripMenuItemArray
        Inherits ControlArray(Of ToolStripMenuItem)
        Public Event Click As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            AddHandler DirectCast(o, ToolStripMenuItem).Click, Sub(s, e) RaiseEvent Click(s, e)
        End Sub
    End Class

    Public Class LabelArray
        Inherits ControlArray(Of Label)
        Public Event Click As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event MouseDown As MouseEventHandler
        Public Event MouseMove As MouseEventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim c As Label = DirectCast(o, Label)
            AddHandler c.Click, Sub(s, e) RaiseEvent Click(s, e)
            AddHandler c.DoubleClick, Sub(s, e) RaiseEvent DoubleClick(s, e)
            AddHandler c.MouseDown, Sub(s, e) RaiseEvent MouseDown(s, e)
            AddHandler c.MouseMove, Sub(s, e) RaiseEvent MouseMove(s, e)
        End Sub
    End Class

    Public Class ButtonArray
        Inherits ControlArray(Of Button)
        Public Event Click As EventHandler
        Public Event KeyPress As KeyPressEventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim c As Button = DirectCast(o, Button)
            AddHandler c.Click, Sub(s, e) RaiseEvent Click(s, e)
            AddHandler c.KeyPress, Sub(s, e) RaiseEvent KeyPress(s, e)
        End Sub
    End Class

    Public Class TextBoxArray
        Inherits ControlArray(Of TextBox)
        Public Event Click As EventHandler
        Public Event TextChanged As EventHandler
        Public Event Enter As EventHandler
        Public Event Leave As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event KeyUp As KeyEventHandler
        Public Event KeyPress As KeyPressEventHandler
        Public Event MouseDown As MouseEventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim c As TextBox = DirectCast(o, TextBox)
            AddHandler c.Click, Sub(s, e) RaiseEvent Click(s, e)
            AddHandler c.TextChanged, Sub(s, e) RaiseEvent TextChanged(s, e)
            AddHandler c.Enter, Sub(s, e) RaiseEvent Enter(s, e)
            AddHandler c.Leave, Sub(s, e) RaiseEvent Leave(s, e)
            AddHandler c.KeyDown, Sub(s, e) RaiseEvent KeyDown(s, e)
            AddHandler c.KeyUp, Sub(s, e) RaiseEvent KeyUp(s, e)
            AddHandler c.KeyPress, Sub(s, e) RaiseEvent KeyPress(s, e)
            AddHandler c.MouseDown, Sub(s, e) RaiseEvent MouseDown(s, e)
        End Sub
    End Class

    Public Class CheckBoxArray
        Inherits ControlArray(Of CheckBox)
        Public Event CheckStateChanged As EventHandler
        Public Event KeyPress As KeyPressEventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim c As CheckBox = DirectCast(o, CheckBox)
            AddHandler c.CheckStateChanged, Sub(s, e) RaiseEvent CheckStateChanged(s, e)
            AddHandler c.KeyPress, Sub(s, e) RaiseEvent KeyPress(s, e)
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits ControlArray(Of RadioButton)
        Public Event CheckedChanged As EventHandler
        Public Event KeyPress As KeyPressEventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim c As RadioButton = DirectCast(o, RadioButton)
            AddHandler c.CheckedChanged, Sub(s, e) RaiseEvent CheckedChanged(s, e)
            AddHandler c.KeyPress, Sub(s, e) RaiseEvent KeyPress(s, e)
        End Sub
    End Class

    Public Class PictureBoxArray
        Inherits ControlArray(Of PictureBox)
        Public Event Click As EventHandler
        Public Event MouseMove As MouseEventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim c As PictureBox = DirectCast(o, PictureBox)
            AddHandler c.Click, Sub(s, e) RaiseEvent Click(s, e)
            AddHandler c.MouseMove, Sub(s, e) RaiseEvent MouseMove(s, e)
        End Sub
    End Class

    Public Class PanelArray
        Inherits ControlArray(Of Panel)
        Public Event Click As EventHandler
        Public Event MouseDown As MouseEventHandler
        Public Event MouseMove As MouseEventHandler
        Public Event MouseUp As MouseEventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim c As Panel = DirectCast(o, Panel)
            AddHandler c.Click, Sub(s, e) RaiseEvent Click(s, e)
            AddHandler c.MouseDown, Sub(s, e) RaiseEvent MouseDown(s, e)
            AddHandler c.MouseMove, Sub(s, e) RaiseEvent MouseMove(s, e)
            AddHandler c.MouseUp, Sub(s, e) RaiseEvent MouseUp(s, e)
        End Sub
    End Class

    Public Class ToolStripArray
        Inherits ControlArray(Of ToolStrip)
        Public Event Click As EventHandler
        Public Event MouseMove As MouseEventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim c As ToolStrip = DirectCast(o, ToolStrip)
            AddHandler c.Click, Sub(s, e) RaiseEvent Click(s, e)
            AddHandler c.MouseMove, Sub(s, e) RaiseEvent MouseMove(s, e)
        End Sub
    End Class

    Public Class ComboBoxArray
        Inherits ControlArray(Of ComboBox)
        Public Event Enter As EventHandler
        Public Event Leave As EventHandler
        Public Event KeyPress As KeyPressEventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim c As ComboBox = DirectCast(o, ComboBox)
            AddHandler c.Enter, Sub(s, e) RaiseEvent Enter(s, e)
            AddHandler c.Leave, Sub(s, e) RaiseEvent Leave(s, e)
            AddHandler c.KeyPress, Sub(s, e) RaiseEvent KeyPress(s, e)
        End Sub
    End Class

    Public Class ListBoxArray
        Inherits ControlArray(Of ListBox)
        Public Event Leave As EventHandler
        Public Event KeyPress As KeyPressEventHandler
        Public Event MouseUp As MouseEventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim c As ListBox = DirectCast(o, ListBox)
            AddHandler c.Leave, Sub(s, e) RaiseEvent Leave(s, e)
            AddHandler c.KeyPress, Sub(s, e) RaiseEvent KeyPress(s, e)
            AddHandler c.MouseUp, Sub(s, e) RaiseEvent MouseUp(s, e)
        End Sub
    End Class

    Public Class ProgressBarArray
        Inherits ControlArray(Of ProgressBar)

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class ImageListArray
        Inherits ControlArray(Of ImageList)

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

End Namespace
