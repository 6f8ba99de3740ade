' Stand-in for the event-argument classes and delegates of the flex-grid ActiveX control
' AxwingridCAERPV1.Axwingrid (no COM here). The fields are those the handlers read; a handler
' may write keyCode, keyAscii back and the grid honours it.
Namespace AxwingridCAERPV1

    Public Class __wingrid_ContextMenuEvent
    End Class
    Public Delegate Sub __wingrid_ContextMenuEventHandler(ByVal sender As Object, ByVal e As __wingrid_ContextMenuEvent)

    Public Class __wingrid_BeforeUserResizeEvent
    End Class
    Public Delegate Sub __wingrid_BeforeUserResizeEventHandler(ByVal sender As Object, ByVal e As __wingrid_BeforeUserResizeEvent)

    Public Class __wingrid_AfterUserResizeEvent
    End Class
    Public Delegate Sub __wingrid_AfterUserResizeEventHandler(ByVal sender As Object, ByVal e As __wingrid_AfterUserResizeEvent)

    Public Class __wingrid_BeforeRowColChangeEvent
    End Class
    Public Delegate Sub __wingrid_BeforeRowColChangeEventHandler(ByVal sender As Object, ByVal e As __wingrid_BeforeRowColChangeEvent)

    Public Class __wingrid_BeforeSelChangeEvent
    End Class
    Public Delegate Sub __wingrid_BeforeSelChangeEventHandler(ByVal sender As Object, ByVal e As __wingrid_BeforeSelChangeEvent)

    Public Class __wingrid_CompareEvent
        Public row1 As Integer
        Public row2 As Integer
        Public cmp As Integer
        Public Sub New(ByVal row1 As Integer, ByVal row2 As Integer, ByVal cmp As Integer)
            Me.row1 = row1
            Me.row2 = row2
            Me.cmp = cmp
        End Sub
    End Class
    Public Delegate Sub __wingrid_CompareEventHandler(ByVal sender As Object, ByVal e As __wingrid_CompareEvent)

    Public Class __wingrid_PreviewKeyDownEvent
    End Class
    Public Delegate Sub __wingrid_PreviewKeyDownEventHandler(ByVal sender As Object, ByVal e As __wingrid_PreviewKeyDownEvent)

    Public Class __wingrid_PreviewKeyUpEvent
    End Class
    Public Delegate Sub __wingrid_PreviewKeyUpEventHandler(ByVal sender As Object, ByVal e As __wingrid_PreviewKeyUpEvent)

    Public Class __wingrid_KeyDownEvent
        Public keyCode As Short
        Public shift As Short
        Public Sub New(ByVal keyCode As Short, ByVal shift As Short)
            Me.keyCode = keyCode
            Me.shift = shift
        End Sub
    End Class
    Public Delegate Sub __wingrid_KeyDownEventHandler(ByVal sender As Object, ByVal e As __wingrid_KeyDownEvent)

    Public Class __wingrid_KeyUpEvent
        Public keyCode As Short
        Public shift As Short
        Public Sub New(ByVal keyCode As Short, ByVal shift As Short)
            Me.keyCode = keyCode
            Me.shift = shift
        End Sub
    End Class
    Public Delegate Sub __wingrid_KeyUpEventHandler(ByVal sender As Object, ByVal e As __wingrid_KeyUpEvent)

    Public Class __wingrid_KeyPressEvent
        Public keyAscii As Short
        Public Sub New(ByVal keyAscii As Short)
            Me.keyAscii = keyAscii
        End Sub
    End Class
    Public Delegate Sub __wingrid_KeyPressEventHandler(ByVal sender As Object, ByVal e As __wingrid_KeyPressEvent)

    Public Class __wingrid_BeforeMouseDownEvent
    End Class
    Public Delegate Sub __wingrid_BeforeMouseDownEventHandler(ByVal sender As Object, ByVal e As __wingrid_BeforeMouseDownEvent)

    Public Class __wingrid_MouseDownEvent
        Public button As Short
        Public shift As Short
        Public x As Single
        Public y As Single
        Public Sub New(ByVal button As Short, ByVal shift As Short, ByVal x As Single, ByVal y As Single)
            Me.button = button
            Me.shift = shift
            Me.x = x
            Me.y = y
        End Sub
    End Class
    Public Delegate Sub __wingrid_MouseDownEventHandler(ByVal sender As Object, ByVal e As __wingrid_MouseDownEvent)

    Public Class __wingrid_MouseMoveEvent
        Public button As Short
        Public shift As Short
        Public x As Single
        Public y As Single
        Public Sub New(ByVal button As Short, ByVal shift As Short, ByVal x As Single, ByVal y As Single)
            Me.button = button
            Me.shift = shift
            Me.x = x
            Me.y = y
        End Sub
    End Class
    Public Delegate Sub __wingrid_MouseMoveEventHandler(ByVal sender As Object, ByVal e As __wingrid_MouseMoveEvent)

    Public Class __wingrid_MouseUpEvent
        Public button As Short
        Public shift As Short
        Public x As Single
        Public y As Single
        Public Sub New(ByVal button As Short, ByVal shift As Short, ByVal x As Single, ByVal y As Single)
            Me.button = button
            Me.shift = shift
            Me.x = x
            Me.y = y
        End Sub
    End Class
    Public Delegate Sub __wingrid_MouseUpEventHandler(ByVal sender As Object, ByVal e As __wingrid_MouseUpEvent)

    Public Class __wingrid_MouseWheelEvent
        Public delta As Integer
        Public Sub New(ByVal delta As Integer)
            Me.delta = delta
        End Sub
    End Class
    Public Delegate Sub __wingrid_MouseWheelEventHandler(ByVal sender As Object, ByVal e As __wingrid_MouseWheelEvent)

    Public Class __wingrid_OLECompleteDragEvent
    End Class
    Public Delegate Sub __wingrid_OLECompleteDragEventHandler(ByVal sender As Object, ByVal e As __wingrid_OLECompleteDragEvent)

    Public Class __wingrid_OLEDragDropEvent
    End Class
    Public Delegate Sub __wingrid_OLEDragDropEventHandler(ByVal sender As Object, ByVal e As __wingrid_OLEDragDropEvent)

    Public Class __wingrid_OLEDragOverEvent
    End Class
    Public Delegate Sub __wingrid_OLEDragOverEventHandler(ByVal sender As Object, ByVal e As __wingrid_OLEDragOverEvent)

    Public Class __wingrid_OLEGiveFeedbackEvent
    End Class
    Public Delegate Sub __wingrid_OLEGiveFeedbackEventHandler(ByVal sender As Object, ByVal e As __wingrid_OLEGiveFeedbackEvent)

    Public Class __wingrid_OLESetDataEvent
    End Class
    Public Delegate Sub __wingrid_OLESetDataEventHandler(ByVal sender As Object, ByVal e As __wingrid_OLESetDataEvent)

    Public Class __wingrid_OLEStartDragEvent
    End Class
    Public Delegate Sub __wingrid_OLEStartDragEventHandler(ByVal sender As Object, ByVal e As __wingrid_OLEStartDragEvent)

End Namespace
