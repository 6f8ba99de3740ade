' Stand-in for Microsoft.VisualBasic.PowerPacks (line and shape controls), which can't be had here:
' a ShapeContainer control paints the lines, rectangles and ovals it holds; only the members the
' program uses.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.PowerPacks

    ''' <summary>Fills its parent, behind the other controls, and paints its shapes.</summary>
    Public Class ShapeContainer
        Inherits Control

        Public ReadOnly Property Shapes As ShapeCollection

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.Transparent
            Dock = DockStyle.Fill
            Shapes = New ShapeCollection(Me)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each s As Shape In Shapes
                If s.Visible Then s.Paint(e.Graphics)
            Next
        End Sub

        ' A click goes to the topmost visible shape under the mouse.
        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            For i As Integer = Shapes.Count - 1 To 0 Step -1
                If Shapes(i).Visible AndAlso Shapes(i).Bounds.Contains(e.Location) Then
                    Shapes(i).RaiseClick(e)
                    Exit For
                End If
            Next
        End Sub
    End Class

    Public Class ShapeCollection
        Inherits System.Collections.ObjectModel.Collection(Of Shape)

        Private ReadOnly owner As ShapeContainer

        Friend Sub New(ByVal owner As ShapeContainer)
            Me.owner = owner
        End Sub

        Public Sub AddRange(ByVal shapes() As Shape)
            For Each s As Shape In shapes
                Add(s)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Shape)
            If item.Parent IsNot Nothing Then item.Parent.Shapes.Remove(item)
            MyBase.InsertItem(index, item)
            item.holder = owner
            owner.Invalidate()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Me(index).holder = Nothing
            MyBase.RemoveItem(index)
            owner.Invalidate()
        End Sub
    End Class

    Public MustInherit Class Shape
        Inherits System.ComponentModel.Component

        Friend holder As ShapeContainer
        Private _visible As Boolean = True
        Private _borderColor As Color = SystemColors.WindowText
        Private _borderWidth As Integer = 1
        Private _borderStyle As DashStyle = DashStyle.Solid

        Public Event Click As EventHandler

        Public Property Name As String

        Public ReadOnly Property Parent As ShapeContainer
            Get
                Return holder
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return _borderColor
            End Get
            Set(ByVal value As Color)
                _borderColor = value
                Changed()
            End Set
        End Property

        Public Property BorderWidth As Integer
            Get
                Return _borderWidth
            End Get
            Set(ByVal value As Integer)
                _borderWidth = value
                Changed()
            End Set
        End Property

        Public Property BorderStyle As DashStyle
            Get
                Return _borderStyle
            End Get
            Set(ByVal value As DashStyle)
                _borderStyle = value
                Changed()
            End Set
        End Property

        ''' <summary>Paints this shape last, over the others in its container.</summary>
        Public Sub BringToFront()
            Dim c As ShapeContainer = holder
            If c Is Nothing Then Return
            c.Shapes.Remove(Me)
            c.Shapes.Add(Me)
        End Sub

        Protected Sub Changed()
            If holder IsNot Nothing Then holder.Invalidate()
        End Sub

        Protected Function MakePen() As Pen
            Dim p As New Pen(_borderColor, Math.Max(_borderWidth, 1))
            ' Custom carries no dash pattern of its own here: drawn solid.
            If _borderStyle <> DashStyle.Custom Then p.DashStyle = _borderStyle
            Return p
        End Function

        Friend Sub RaiseClick(ByVal e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub

        Friend MustOverride ReadOnly Property Bounds As Rectangle
        Friend MustOverride Sub Paint(ByVal g As Graphics)
    End Class

    Public Class LineShape
        Inherits Shape

        Private _x1, _y1, _x2, _y2 As Integer

        Public Property X1 As Integer
            Get
                Return _x1
            End Get
            Set(ByVal value As Integer)
                _x1 = value
                Changed()
            End Set
        End Property

        Public Property Y1 As Integer
            Get
                Return _y1
            End Get
            Set(ByVal value As Integer)
                _y1 = value
                Changed()
            End Set
        End Property

        Public Property X2 As Integer
            Get
                Return _x2
            End Get
            Set(ByVal value As Integer)
                _x2 = value
                Changed()
            End Set
        End Property

        Public Property Y2 As Integer
            Get
                Return _y2
            End Get
            Set(ByVal value As Integer)
                _y2 = value
                Changed()
            End Set
        End Property

        Friend Overrides ReadOnly Property Bounds As Rectangle
            Get
                Dim r As Rectangle = Rectangle.FromLTRB(Math.Min(_x1, _x2), Math.Min(_y1, _y2), Math.Max(_x1, _x2), Math.Max(_y1, _y2))
                r.Inflate(BorderWidth + 2, BorderWidth + 2)
                Return r
            End Get
        End Property

        Friend Overrides Sub Paint(ByVal g As Graphics)
            Using p As Pen = MakePen()
                g.DrawLine(p, _x1, _y1, _x2, _y2)
            End Using
        End Sub
    End Class

    ''' <summary>A shape that fills a box. BackStyle and FillStyle are never set by the program, so
    ''' they stay transparent: BackColor and FillColor are kept but not painted.</summary>
    Public MustInherit Class SimpleShape
        Inherits Shape

        Private box As Rectangle

        Public Property BackColor As Color = SystemColors.Control
        Public Property FillColor As Color = Color.Black
        Public Property SelectionColor As Color = SystemColors.Highlight

        Public Property Location As Point
            Get
                Return box.Location
            End Get
            Set(ByVal value As Point)
                box.Location = value
                Changed()
            End Set
        End Property

        Public Property Size As Size
            Get
                Return box.Size
            End Get
            Set(ByVal value As Size)
                box.Size = value
                Changed()
            End Set
        End Property

        Public Property Left As Integer
            Get
                Return box.X
            End Get
            Set(ByVal value As Integer)
                SetBounds(value, box.Y, box.Width, box.Height)
            End Set
        End Property

        Public Property Top As Integer
            Get
                Return box.Y
            End Get
            Set(ByVal value As Integer)
                SetBounds(box.X, value, box.Width, box.Height)
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return box.Width
            End Get
            Set(ByVal value As Integer)
                SetBounds(box.X, box.Y, value, box.Height)
            End Set
        End Property

        Public Property Height As Integer
            Get
                Return box.Height
            End Get
            Set(ByVal value As Integer)
                SetBounds(box.X, box.Y, box.Width, value)
            End Set
        End Property

        Public Sub SetBounds(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
            box = New Rectangle(x, y, width, height)
            Changed()
        End Sub

        Friend Overrides ReadOnly Property Bounds As Rectangle
            Get
                Return box
            End Get
        End Property

        ' The border is drawn inside the box (its right and bottom edges at Width - 1, Height - 1).
        Protected ReadOnly Property BorderBox As Rectangle
            Get
                Return New Rectangle(box.X, box.Y, box.Width - 1, box.Height - 1)
            End Get
        End Property
    End Class

    Public Class RectangleShape
        Inherits SimpleShape

        Friend Overrides Sub Paint(ByVal g As Graphics)
            Using p As Pen = MakePen()
                g.DrawRectangle(p, BorderBox)
            End Using
        End Sub
    End Class

    Public Class OvalShape
        Inherits SimpleShape

        Friend Overrides Sub Paint(ByVal g As Graphics)
            Using p As Pen = MakePen()
                g.DrawEllipse(p, BorderBox)
            End Using
        End Sub
    End Class

End Namespace

' Imported by a few files; nothing in it is used.
Namespace Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
End Namespace
