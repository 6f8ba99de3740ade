' Groups Axwingrid controls into one VB6-style control array. Each grid gets a design-time Index,
' can be fetched by that number, and sends its events through one shared set of array-level
' events. The base compatibility class keeps track of the grids and their indexes. This class
' supplies the element type, the Index accessors that forward to the base, and the event wiring.
' When the base hooks a grid, HookUpControlEvents subscribes private Handle methods to that grid,
' and each one re-raises the matching public event with the grid as sender, so subscribers can
' tell grids apart through GetIndex.
Imports System.ComponentModel

''' <summary>
''' ProvideProperty makes the designer show an Index property on each Axwingrid this provider
''' extends. ComponentModel finds the accessors by name: GetIndex and SetIndex, and also
''' ShouldSerializeIndex and ResetIndex. Renaming any of them disconnects it from the Index
''' property.
''' </summary>
<ProvideProperty("Index", GetType(AxwingridCAERPV1.Axwingrid))> Public Class AxwingridArray
	Inherits Microsoft.VisualBasic.Compatibility.VB6.BaseOcxArray
	Implements IExtenderProvider
	''' <summary>
	''' Both constructors only defer to the base. The second passes a container supplied by the
	''' designer on to the base class.
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub
	Public Sub New(ByVal Container As System.ComponentModel.IContainer)
		MyBase.New(Container)
	End Sub
	''' <summary>
	''' VB backs each event below with a hidden delegate field named after the event plus Event, so
	''' ClickEvent is stored in ClickEventEvent. HookUpControlEvents tests these fields to decide
	''' what to wire.
	''' </summary>
	Public Event ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
	Public Event DblClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
	Public Event Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
	Public Event ContextMenuEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_ContextMenuEvent)
	Public Event BeforeUserResize(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_BeforeUserResizeEvent)
	Public Event AfterUserResize(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_AfterUserResizeEvent)
	Public Event LeaveCell(ByVal sender As System.Object, ByVal e As System.EventArgs)
	Public Event EnterCell(ByVal sender As System.Object, ByVal e As System.EventArgs)
	Public Event BeforeRowColChange(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_BeforeRowColChangeEvent)
	Public Event RowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs)
	Public Event BeforeSelChange(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_BeforeSelChangeEvent)
	Public Event SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs)
	Public Event Compare(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_CompareEvent)
	Public Event PreviewKeyDownEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_PreviewKeyDownEvent)
	Public Event PreviewKeyUp(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_PreviewKeyUpEvent)
	Public Event KeyDownEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyDownEvent)
	Public Event KeyUpEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent)
	Public Event KeyPressEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyPressEvent)
	Public Event BeforeMouseDown(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_BeforeMouseDownEvent)
	Public Event MouseDownEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_MouseDownEvent)
	Public Event MouseMoveEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_MouseMoveEvent)
	Public Event MouseUpEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_MouseUpEvent)
	Public Event MouseEnterEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
	Public Event MouseLeaveEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
	Public Event MouseWheelEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_MouseWheelEvent)
	Public Event OLECompleteDrag(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_OLECompleteDragEvent)
	Public Event OLEDragDrop(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_OLEDragDropEvent)
	Public Event OLEDragOver(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_OLEDragOverEvent)
	Public Event OLEGiveFeedback(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_OLEGiveFeedbackEvent)
	Public Event OLESetData(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_OLESetDataEvent)
	Public Event OLEStartDrag(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_OLEStartDragEvent)
	''' <summary>
	''' EditorBrowsableState.Never hides this designer-facing member from IntelliSense, but it can
	''' still be called. For a target that is not an Axwingrid, the If is skipped and the function
	''' result stays at its Boolean default of False. For a grid, the base makes the decision.
	''' </summary>
	<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> Public Function CanExtend(ByVal target As Object) As Boolean Implements System.ComponentModel.IExtenderProvider.CanExtend
		If TypeOf target Is AxwingridCAERPV1.Axwingrid Then
			CanExtend = Me.BaseCanExtend(target)
		End If
	End Function
	''' <summary>
	''' Reads the index the base recorded for o. A handler can cast its sender to Axwingrid and pass
	''' it here to learn which element raised the event.
	''' </summary>
	Public Function GetIndex(ByVal o As AxwingridCAERPV1.Axwingrid) As Integer
		GetIndex = Me.BaseGetIndex(o)
	End Function
	<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> Public Sub SetIndex(ByVal o As AxwingridCAERPV1.Axwingrid, ByVal Index As Integer)
		' CShort narrows the Integer to a 16-bit Short, so only values from -32768 to 32767
		' convert. For example, 40000 has no Short value and raises an overflow error under VB's
		' default integer checks.
		Me.BaseSetIndex(o, CShort(Index), False)
	End Sub
	''' <summary>
	''' The designer calls this before writing Index into generated code, and the base decides
	''' whether the grid's value needs to be saved.
	''' </summary>
	<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> Public Function ShouldSerializeIndex(ByVal o As AxwingridCAERPV1.Axwingrid) As Boolean
		ShouldSerializeIndex = Me.BaseShouldSerializeIndex(o)
	End Function
	''' <summary>
	''' Called when the designer resets Index on a grid; the work is handed to the base for that
	''' grid.
	''' </summary>
	<EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> Public Sub ResetIndex(ByVal o As AxwingridCAERPV1.Axwingrid)
		Me.BaseResetIndex(o)
	End Sub
	''' <summary>
	''' As the default property, arr(2) means arr.Item(2) and returns the grid that the base stores
	''' under index 2.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal Index As Integer) As AxwingridCAERPV1.Axwingrid
		Get
			' The same Short narrowing as SetIndex applies here. The CType cast turns the base's
			' stored object back into an Axwingrid.
			Item = CType(Me.BaseGetItem(CShort(Index)), AxwingridCAERPV1.Axwingrid)
		End Get
	End Property
	''' <summary>
	''' Reports Axwingrid to the base class as the type of control this array holds.
	''' </summary>
	Protected Overrides Function GetControlInstanceType() As System.Type
		Return GetType(AxwingridCAERPV1.Axwingrid)
	End Function
	''' <summary>
	''' Receives one element as Object each time it is called and subscribes the grid-specific
	''' events for that element.
	''' </summary>
	Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
		' CType raises InvalidCastException if o is not an Axwingrid, so only grids get past this
		' line.
		Dim ctl As AxwingridCAERPV1.Axwingrid = CType(o, AxwingridCAERPV1.Axwingrid)
		' The base wiring runs first, then the grid-specific subscriptions below are added.
		MyBase.HookUpControlEvents(o)
		' Each block subscribes only if the array event already has a handler. The backing field
		' is Nothing until the first AddHandler or Handles hookup. For example, with no ClickEvent
		' subscriber the grid's ClickEvent is left alone and its clicks are not forwarded. The
		' test reads the field at the moment of this call.
		If Not ClickEventEvent Is Nothing Then
			AddHandler ctl.ClickEvent, New System.EventHandler(AddressOf HandleClickEvent)
		End If
		If Not DblClickEvent Is Nothing Then
			AddHandler ctl.DblClick, New System.EventHandler(AddressOf HandleDblClick)
		End If
		If Not ScrollEvent Is Nothing Then
			AddHandler ctl.Scroll, New System.EventHandler(AddressOf HandleScroll)
		End If
		' Events that carry their own argument class need the grid's matching delegate type
		' instead of System.EventHandler. The Handle method's signature must fit that delegate.
		If Not ContextMenuEventEvent Is Nothing Then
			AddHandler ctl.ContextMenuEvent, New AxwingridCAERPV1.__wingrid_ContextMenuEventHandler(AddressOf HandleContextMenuEvent)
		End If
		If Not BeforeUserResizeEvent Is Nothing Then
			AddHandler ctl.BeforeUserResize, New AxwingridCAERPV1.__wingrid_BeforeUserResizeEventHandler(AddressOf HandleBeforeUserResize)
		End If
		If Not AfterUserResizeEvent Is Nothing Then
			AddHandler ctl.AfterUserResize, New AxwingridCAERPV1.__wingrid_AfterUserResizeEventHandler(AddressOf HandleAfterUserResize)
		End If
		If Not LeaveCellEvent Is Nothing Then
			AddHandler ctl.LeaveCell, New System.EventHandler(AddressOf HandleLeaveCell)
		End If
		If Not EnterCellEvent Is Nothing Then
			AddHandler ctl.EnterCell, New System.EventHandler(AddressOf HandleEnterCell)
		End If
		If Not BeforeRowColChangeEvent Is Nothing Then
			AddHandler ctl.BeforeRowColChange, New AxwingridCAERPV1.__wingrid_BeforeRowColChangeEventHandler(AddressOf HandleBeforeRowColChange)
		End If
		If Not RowColChangeEvent Is Nothing Then
			AddHandler ctl.RowColChange, New System.EventHandler(AddressOf HandleRowColChange)
		End If
		If Not BeforeSelChangeEvent Is Nothing Then
			AddHandler ctl.BeforeSelChange, New AxwingridCAERPV1.__wingrid_BeforeSelChangeEventHandler(AddressOf HandleBeforeSelChange)
		End If
		If Not SelChangeEvent Is Nothing Then
			AddHandler ctl.SelChange, New System.EventHandler(AddressOf HandleSelChange)
		End If
		If Not CompareEvent Is Nothing Then
			AddHandler ctl.Compare, New AxwingridCAERPV1.__wingrid_CompareEventHandler(AddressOf HandleCompare)
		End If
		' The array event names follow the grid's own names one for one. That is why
		' PreviewKeyDownEvent pairs with PreviewKeyUp despite the uneven suffixes.
		If Not PreviewKeyDownEventEvent Is Nothing Then
			AddHandler ctl.PreviewKeyDownEvent, New AxwingridCAERPV1.__wingrid_PreviewKeyDownEventHandler(AddressOf HandlePreviewKeyDownEvent)
		End If
		If Not PreviewKeyUpEvent Is Nothing Then
			AddHandler ctl.PreviewKeyUp, New AxwingridCAERPV1.__wingrid_PreviewKeyUpEventHandler(AddressOf HandlePreviewKeyUp)
		End If
		If Not KeyDownEventEvent Is Nothing Then
			AddHandler ctl.KeyDownEvent, New AxwingridCAERPV1.__wingrid_KeyDownEventHandler(AddressOf HandleKeyDownEvent)
		End If
		If Not KeyUpEventEvent Is Nothing Then
			AddHandler ctl.KeyUpEvent, New AxwingridCAERPV1.__wingrid_KeyUpEventHandler(AddressOf HandleKeyUpEvent)
		End If
		If Not KeyPressEventEvent Is Nothing Then
			AddHandler ctl.KeyPressEvent, New AxwingridCAERPV1.__wingrid_KeyPressEventHandler(AddressOf HandleKeyPressEvent)
		End If
		' BeforeMouseDown and the mouse events after it are each checked separately. Subscribing
		' to MouseDownEvent alone wires only that event on the grid.
		If Not BeforeMouseDownEvent Is Nothing Then
			AddHandler ctl.BeforeMouseDown, New AxwingridCAERPV1.__wingrid_BeforeMouseDownEventHandler(AddressOf HandleBeforeMouseDown)
		End If
		If Not MouseDownEventEvent Is Nothing Then
			AddHandler ctl.MouseDownEvent, New AxwingridCAERPV1.__wingrid_MouseDownEventHandler(AddressOf HandleMouseDownEvent)
		End If
		If Not MouseMoveEventEvent Is Nothing Then
			AddHandler ctl.MouseMoveEvent, New AxwingridCAERPV1.__wingrid_MouseMoveEventHandler(AddressOf HandleMouseMoveEvent)
		End If
		If Not MouseUpEventEvent Is Nothing Then
			AddHandler ctl.MouseUpEvent, New AxwingridCAERPV1.__wingrid_MouseUpEventHandler(AddressOf HandleMouseUpEvent)
		End If
		If Not MouseEnterEventEvent Is Nothing Then
			AddHandler ctl.MouseEnterEvent, New System.EventHandler(AddressOf HandleMouseEnterEvent)
		End If
		If Not MouseLeaveEventEvent Is Nothing Then
			AddHandler ctl.MouseLeaveEvent, New System.EventHandler(AddressOf HandleMouseLeaveEvent)
		End If
		If Not MouseWheelEventEvent Is Nothing Then
			AddHandler ctl.MouseWheelEvent, New AxwingridCAERPV1.__wingrid_MouseWheelEventHandler(AddressOf HandleMouseWheelEvent)
		End If
		' The six OLE drag-and-drop events are also wired independently. For example, a handler on
		' OLEDragDrop alone leaves OLEDragOver and OLEStartDrag unsubscribed on every grid hooked
		' by this call.
		If Not OLECompleteDragEvent Is Nothing Then
			AddHandler ctl.OLECompleteDrag, New AxwingridCAERPV1.__wingrid_OLECompleteDragEventHandler(AddressOf HandleOLECompleteDrag)
		End If
		If Not OLEDragDropEvent Is Nothing Then
			AddHandler ctl.OLEDragDrop, New AxwingridCAERPV1.__wingrid_OLEDragDropEventHandler(AddressOf HandleOLEDragDrop)
		End If
		If Not OLEDragOverEvent Is Nothing Then
			AddHandler ctl.OLEDragOver, New AxwingridCAERPV1.__wingrid_OLEDragOverEventHandler(AddressOf HandleOLEDragOver)
		End If
		If Not OLEGiveFeedbackEvent Is Nothing Then
			AddHandler ctl.OLEGiveFeedback, New AxwingridCAERPV1.__wingrid_OLEGiveFeedbackEventHandler(AddressOf HandleOLEGiveFeedback)
		End If
		If Not OLESetDataEvent Is Nothing Then
			AddHandler ctl.OLESetData, New AxwingridCAERPV1.__wingrid_OLESetDataEventHandler(AddressOf HandleOLESetData)
		End If
		If Not OLEStartDragEvent Is Nothing Then
			AddHandler ctl.OLEStartDrag, New AxwingridCAERPV1.__wingrid_OLEStartDragEventHandler(AddressOf HandleOLEStartDrag)
		End If
	End Sub
	''' <summary>
	''' Forwards with the grid itself as sender, so one handler on the array serves every element.
	''' RaiseEvent does nothing if ClickEvent has lost all its subscribers since the hookup.
	''' </summary>
	Private Sub HandleClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
		RaiseEvent ClickEvent(sender, e)
	End Sub
	Private Sub HandleDblClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
		RaiseEvent DblClick(sender, e)
	End Sub
	Private Sub HandleScroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
		RaiseEvent Scroll(sender, e)
	End Sub
	''' <summary>
	''' The argument object from the grid is handed on as received, so array subscribers see the
	''' same e the grid raised.
	''' </summary>
	Private Sub HandleContextMenuEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_ContextMenuEvent)
		RaiseEvent ContextMenuEvent(sender, e)
	End Sub
	Private Sub HandleBeforeUserResize(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_BeforeUserResizeEvent)
		RaiseEvent BeforeUserResize(sender, e)
	End Sub
	Private Sub HandleAfterUserResize(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_AfterUserResizeEvent)
		RaiseEvent AfterUserResize(sender, e)
	End Sub
	Private Sub HandleLeaveCell(ByVal sender As System.Object, ByVal e As System.EventArgs)
		RaiseEvent LeaveCell(sender, e)
	End Sub
	Private Sub HandleEnterCell(ByVal sender As System.Object, ByVal e As System.EventArgs)
		RaiseEvent EnterCell(sender, e)
	End Sub
	''' <summary>
	''' RaiseEvent is synchronous. Every array subscriber to BeforeRowColChange finishes before this
	''' method returns to the grid's event.
	''' </summary>
	Private Sub HandleBeforeRowColChange(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_BeforeRowColChangeEvent)
		RaiseEvent BeforeRowColChange(sender, e)
	End Sub
	Private Sub HandleRowColChange(ByVal sender As System.Object, ByVal e As System.EventArgs)
		RaiseEvent RowColChange(sender, e)
	End Sub
	Private Sub HandleBeforeSelChange(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_BeforeSelChangeEvent)
		RaiseEvent BeforeSelChange(sender, e)
	End Sub
	Private Sub HandleSelChange(ByVal sender As System.Object, ByVal e As System.EventArgs)
		RaiseEvent SelChange(sender, e)
	End Sub
	''' <summary>
	''' Compare is forwarded like the rest. It reaches the array only if it had a subscriber when
	''' the grid was hooked.
	''' </summary>
	Private Sub HandleCompare(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_CompareEvent)
		RaiseEvent Compare(sender, e)
	End Sub
	Private Sub HandlePreviewKeyDownEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_PreviewKeyDownEvent)
		RaiseEvent PreviewKeyDownEvent(sender, e)
	End Sub
	Private Sub HandlePreviewKeyUp(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_PreviewKeyUpEvent)
		RaiseEvent PreviewKeyUp(sender, e)
	End Sub
	Private Sub HandleKeyDownEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyDownEvent)
		RaiseEvent KeyDownEvent(sender, e)
	End Sub
	Private Sub HandleKeyUpEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyUpEvent)
		RaiseEvent KeyUpEvent(sender, e)
	End Sub
	Private Sub HandleKeyPressEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_KeyPressEvent)
		RaiseEvent KeyPressEvent(sender, e)
	End Sub
	''' <summary>
	''' As with every handler here, sender is passed through unchanged rather than replaced with the
	''' array, so GetIndex on it still works.
	''' </summary>
	Private Sub HandleBeforeMouseDown(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_BeforeMouseDownEvent)
		RaiseEvent BeforeMouseDown(sender, e)
	End Sub
	Private Sub HandleMouseDownEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_MouseDownEvent)
		RaiseEvent MouseDownEvent(sender, e)
	End Sub
	Private Sub HandleMouseMoveEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_MouseMoveEvent)
		RaiseEvent MouseMoveEvent(sender, e)
	End Sub
	Private Sub HandleMouseUpEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_MouseUpEvent)
		RaiseEvent MouseUpEvent(sender, e)
	End Sub
	Private Sub HandleMouseEnterEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
		RaiseEvent MouseEnterEvent(sender, e)
	End Sub
	Private Sub HandleMouseLeaveEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
		RaiseEvent MouseLeaveEvent(sender, e)
	End Sub
	Private Sub HandleMouseWheelEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_MouseWheelEvent)
		RaiseEvent MouseWheelEvent(sender, e)
	End Sub
	Private Sub HandleOLECompleteDrag(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_OLECompleteDragEvent)
		RaiseEvent OLECompleteDrag(sender, e)
	End Sub
	Private Sub HandleOLEDragDrop(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_OLEDragDropEvent)
		RaiseEvent OLEDragDrop(sender, e)
	End Sub
	Private Sub HandleOLEDragOver(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_OLEDragOverEvent)
		RaiseEvent OLEDragOver(sender, e)
	End Sub
	Private Sub HandleOLEGiveFeedback(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_OLEGiveFeedbackEvent)
		RaiseEvent OLEGiveFeedback(sender, e)
	End Sub
	Private Sub HandleOLESetData(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_OLESetDataEvent)
		RaiseEvent OLESetData(sender, e)
	End Sub
	''' <summary>
	''' The last pass-through: it re-raises OLEStartDrag to array subscribers with the original
	''' sender and arguments.
	''' </summary>
	Private Sub HandleOLEStartDrag(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_OLEStartDragEvent)
		RaiseEvent OLEStartDrag(sender, e)
	End Sub
End Class
