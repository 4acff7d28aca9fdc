' Turns each event signature into an Object array so it can be passed to DispatchEvent methods
' that take one. Raise (shared, through VB6Utils.DispatchEvent) and EventHandler (instance,
' through Interceptor.DispatchEvent) box the arguments in signature order and, once the call
' returns, unbox the ByRef positions back into the caller's variables. Dispatch does the reverse
' for one handler: it unboxes the array, invokes either the plain delegate or the nested
' ArrayEventHandler, and writes changed ByRef values back into the same array. Whatever the array
' holds when DispatchEvent returns is what the raiser receives, so the positions used for boxing,
' unboxing and write-back must match across a class's three methods.
Option Explicit On

Namespace Events

''' <summary>
''' Carries button, shift, x and y in both directions: every position is read before the handler
''' runs and written back after it.
''' </summary>
Public Class VB6MouseEventDispatcher
	Inherits VB6EventDispatcherBase

	''' <summary>
	''' Chooses the delegate type from index: a negative index casts handler to
	''' VB6MouseEventHandler, while zero or above casts it to ArrayEventHandler and passes index
	''' first. For example, index -1 calls handler(button, shift, x, y) and index 3 calls handler(3,
	''' button, shift, x, y). A handler of the other delegate type makes the CType throw
	''' InvalidCastException.
	''' </summary>
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' CType converts as well as unboxes, so args(0) may hold any value convertible to Short; a
		' Nothing entry gives 0, and a boxed Integer 40000 throws OverflowException.
		Dim button As Short = CType(args(0), Short)
		Dim shift As Short = CType(args(1), Short)
		Dim x As Single = CType(args(2), Single)
		Dim y As Single = CType(args(3), Single)
		If (index < 0) Then
			CType(handler, VB6MouseEventHandler).Invoke(button, shift, x, y)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, button, shift, x, y)
		End If
		' The ParamArray receives the caller's own array when one is passed, so these assignments
		' are visible to the caller after Dispatch returns.
		args(0) = button
		args(1) = shift
		args(2) = x
		args(3) = y
	End Sub
	''' <summary>
	''' Same parameters as VB6MouseEventHandler with a leading ByRef index; Dispatch passes its own
	''' ByVal copy of index, so a handler changing it has no effect outside Dispatch.
	''' </summary>
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single)

	Public Sub EventHandler(ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single)
		' Boxes the ByRef arguments into a new array in signature order; the array, not these
		' parameters, is what DispatchEvent can change.
		Dim params() As Object = {button, shift, x, y}
		Interceptor.DispatchEvent(params)
		' Reads each position back after dispatch; if an entry no longer converts to Short, the
		' CType throws and the ByRef variables after it keep their old values.
		button = CType(params(0), Short)
		shift = CType(params(1), Short)
		x = CType(params(2), Single)
		y = CType(params(3), Single)
	End Sub

	''' <summary>
	''' Shared counterpart to EventHandler that names the sender and event explicitly and goes
	''' through VB6Utils.DispatchEvent; the boxing order and read-back are the same.
	''' </summary>
	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single)
		Dim params() As Object = {button, shift, x, y}
		VB6Utils.DispatchEvent(sender, eventName, params)
		button = CType(params(0), Short)
		shift = CType(params(1), Short)
		x = CType(params(2), Single)
		y = CType(params(3), Single)
	End Sub
End Class


Public Class VB6NavigateErrorEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' pDisp, url, frame and statusCode are taken as plain Object with no conversion, so
		' Nothing or any type passes through; only cancel is converted.
		Dim pDisp As Object = args(0)
		Dim url As Object = args(1)
		Dim frame As Object = args(2)
		Dim statusCode As Object = args(3)
		Dim cancel As Boolean = CType(args(4), Boolean)
		If (index < 0) Then
			CType(handler, VB6NavigateErrorEventHandler).Invoke(pDisp, url, frame, statusCode, cancel)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, pDisp, url, frame, statusCode, cancel)
		End If
		' pDisp at position 0 is not written back because it is ByVal in both delegate signatures;
		' positions 1 to 4 are.
		args(1) = url
		args(2) = frame
		args(3) = statusCode
		args(4) = cancel
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal pDisp As Object, ByRef url As Object, ByRef frame As Object, ByRef statusCode As Object, ByRef cancel As Boolean)

	Public Sub EventHandler(ByVal pDisp As Object, ByRef url As Object, ByRef frame As Object, ByRef statusCode As Object, ByRef cancel As Boolean)
		Dim params() As Object = {pDisp, url, frame, statusCode, cancel}
		Interceptor.DispatchEvent(params)
		' params(0) is never read back, in line with pDisp being ByVal.
		url = params(1)
		frame = params(2)
		statusCode = params(3)
		cancel = CType(params(4), Boolean)
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal pDisp As Object, ByRef url As Object, ByRef frame As Object, ByRef statusCode As Object, ByRef cancel As Boolean)
		Dim params() As Object = {pDisp, url, frame, statusCode, cancel}
		VB6Utils.DispatchEvent(sender, eventName, params)
		url = params(1)
		frame = params(2)
		statusCode = params(3)
		cancel = CType(params(4), Boolean)
	End Sub
End Class


Public Class VB6NewWindow2EventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' The CType to Object does no conversion; ppDisp stays whatever the array held, Nothing
		' included.
		Dim ppDisp As Object = CType(args(0), Object)
		Dim cancel As Boolean = CType(args(1), Boolean)
		If (index < 0) Then
			CType(handler, VB6NewWindow2EventHandler).Invoke(ppDisp, cancel)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, ppDisp, cancel)
		End If
		' Both positions go back, so a handler can replace ppDisp with another object as well as
		' set cancel.
		args(0) = ppDisp
		args(1) = cancel
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef ppDisp As Object, ByRef cancel As Boolean)

	Public Sub EventHandler(ByRef ppDisp As Object, ByRef cancel As Boolean)
		Dim params() As Object = {ppDisp, cancel}
		Interceptor.DispatchEvent(params)
		ppDisp = params(0)
		cancel = CType(params(1), Boolean)
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef ppDisp As Object, ByRef cancel As Boolean)
		Dim params() As Object = {ppDisp, cancel}
		VB6Utils.DispatchEvent(sender, eventName, params)
		ppDisp = params(0)
		cancel = CType(params(1), Boolean)
	End Sub
End Class


Public Class VB6OLECompleteDragEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' With a single argument the array must still have one element; an empty args throws
		' IndexOutOfRangeException here.
		Dim effect As Integer = CType(args(0), Integer)
		If (index < 0) Then
			CType(handler, VB6OLECompleteDragEventHandler).Invoke(effect)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, effect)
		End If
		args(0) = effect
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef effect As Integer)

	Public Sub EventHandler(ByRef effect As Integer)
		Dim params() As Object = {effect}
		Interceptor.DispatchEvent(params)
		effect = CType(params(0), Integer)
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef effect As Integer)
		Dim params() As Object = {effect}
		VB6Utils.DispatchEvent(sender, eventName, params)
		effect = CType(params(0), Integer)
	End Sub
End Class


Public Class VB6OLEDragDropEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' args(0) must be a VB6DataObject or Nothing; an entry of any other type throws
		' InvalidCastException.
		Dim data As VB6DataObject = CType(args(0), VB6DataObject)
		Dim effect As Integer = CType(args(1), Integer)
		Dim button As Short = CType(args(2), Short)
		Dim shift As Short = CType(args(3), Short)
		Dim x As Single = CType(args(4), Single)
		Dim y As Single = CType(args(5), Single)
		If (index < 0) Then
			CType(handler, VB6OLEDragDropEventHandler).Invoke(data, effect, button, shift, x, y)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, data, effect, button, shift, x, y)
		End If
		' Only effect, at position 1, is written back; data, button, shift, x and y are passed
		' ByRef to the handler, but any change to them stays in these locals.
		args(1) = effect
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef data As VB6DataObject, ByRef effect As Integer, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single)

	Public Sub EventHandler(ByRef data As VB6DataObject, ByRef effect As Integer, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single)
		Dim params() As Object = {data, effect, button, shift, x, y}
		Interceptor.DispatchEvent(params)
		' EventHandler and Raise read all six positions back, taking whatever each holds when
		' DispatchEvent returns.
		data = CType(params(0), VB6DataObject)
		effect = CType(params(1), Integer)
		button = CType(params(2), Short)
		shift = CType(params(3), Short)
		x = CType(params(4), Single)
		y = CType(params(5), Single)
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef data As VB6DataObject, ByRef effect As Integer, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single)
		Dim params() As Object = {data, effect, button, shift, x, y}
		VB6Utils.DispatchEvent(sender, eventName, params)
		data = CType(params(0), VB6DataObject)
		effect = CType(params(1), Integer)
		button = CType(params(2), Short)
		shift = CType(params(3), Short)
		x = CType(params(4), Single)
		y = CType(params(5), Single)
	End Sub
End Class


Public Class VB6OLEDragOverEventDispatcher
	Inherits VB6EventDispatcherBase

	''' <summary>
	''' Same layout as the drag-drop dispatcher, with state added as a seventh argument at position
	''' 6; the handler is chosen by index in the same way.
	''' </summary>
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		Dim data As VB6DataObject = CType(args(0), VB6DataObject)
		Dim effect As Integer = CType(args(1), Integer)
		Dim button As Short = CType(args(2), Short)
		Dim shift As Short = CType(args(3), Short)
		Dim x As Single = CType(args(4), Single)
		Dim y As Single = CType(args(5), Single)
		Dim state As Short = CType(args(6), Short)
		If (index < 0) Then
			CType(handler, VB6OLEDragOverEventHandler).Invoke(data, effect, button, shift, x, y, state)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, data, effect, button, shift, x, y, state)
		End If
		' effect (position 1) and state (position 6) are the only values written back; putting
		' state at position 5 would overwrite y, and the read-back would then give the caller a
		' wrong y.
		args(1) = effect
		args(6) = state
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef data As VB6DataObject, ByRef effect As Integer, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single, ByRef state As Short)

	Public Sub EventHandler(ByRef data As VB6DataObject, ByRef effect As Integer, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single, ByRef state As Short)
		Dim params() As Object = {data, effect, button, shift, x, y, state}
		Interceptor.DispatchEvent(params)
		data = CType(params(0), VB6DataObject)
		effect = CType(params(1), Integer)
		button = CType(params(2), Short)
		shift = CType(params(3), Short)
		x = CType(params(4), Single)
		y = CType(params(5), Single)
		' state is read from position 6 and must still convert to Short.
		state = CType(params(6), Short)
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef data As VB6DataObject, ByRef effect As Integer, ByRef button As Short, ByRef shift As Short, ByRef x As Single, ByRef y As Single, ByRef state As Short)
		Dim params() As Object = {data, effect, button, shift, x, y, state}
		VB6Utils.DispatchEvent(sender, eventName, params)
		data = CType(params(0), VB6DataObject)
		effect = CType(params(1), Integer)
		button = CType(params(2), Short)
		shift = CType(params(3), Short)
		x = CType(params(4), Single)
		y = CType(params(5), Single)
		state = CType(params(6), Short)
	End Sub
End Class


Public Class VB6OLEGiveFeedbackEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		Dim effect As Integer = CType(args(0), Integer)
		Dim defaultCursors As Boolean = CType(args(1), Boolean)
		If (index < 0) Then
			CType(handler, VB6OLEGiveFeedbackEventHandler).Invoke(effect, defaultCursors)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, effect, defaultCursors)
		End If
		' Both arguments go back, so a handler can change effect and defaultCursors.
		args(0) = effect
		args(1) = defaultCursors
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef effect As Integer, ByRef defaultCursors As Boolean)

	Public Sub EventHandler(ByRef effect As Integer, ByRef defaultCursors As Boolean)
		Dim params() As Object = {effect, defaultCursors}
		Interceptor.DispatchEvent(params)
		effect = CType(params(0), Integer)
		' defaultCursors is converted with CType, so a numeric entry such as 0 turns into False.
		defaultCursors = CType(params(1), Boolean)
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef effect As Integer, ByRef defaultCursors As Boolean)
		Dim params() As Object = {effect, defaultCursors}
		VB6Utils.DispatchEvent(sender, eventName, params)
		effect = CType(params(0), Integer)
		defaultCursors = CType(params(1), Boolean)
	End Sub
End Class


Public Class VB6OLESetDataEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		Dim data As VB6DataObject = CType(args(0), VB6DataObject)
		' dataFormat is at position 1, after the data object.
		Dim dataFormat As Short = CType(args(1), Short)
		If (index < 0) Then
			CType(handler, VB6OLESetDataEventHandler).Invoke(data, dataFormat)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, data, dataFormat)
		End If
		' Only dataFormat returns through the array; data keeps the reference that came in.
		args(1) = dataFormat
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef data As VB6DataObject, ByRef dataFormat As Short)

	Public Sub EventHandler(ByRef data As VB6DataObject, ByRef dataFormat As Short)
		Dim params() As Object = {data, dataFormat}
		Interceptor.DispatchEvent(params)
		data = CType(params(0), VB6DataObject)
		' Both positions are read back, the data object by reference.
		dataFormat = CType(params(1), Short)
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef data As VB6DataObject, ByRef dataFormat As Short)
		Dim params() As Object = {data, dataFormat}
		VB6Utils.DispatchEvent(sender, eventName, params)
		data = CType(params(0), VB6DataObject)
		dataFormat = CType(params(1), Short)
	End Sub
End Class


Public Class VB6OLEStartDragEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		Dim data As VB6DataObject = CType(args(0), VB6DataObject)
		' allowedEffects is at position 1, after the data object.
		Dim allowedEffects As Integer = CType(args(1), Integer)
		If (index < 0) Then
			CType(handler, VB6OLEStartDragEventHandler).Invoke(data, allowedEffects)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, data, allowedEffects)
		End If
		' Only allowedEffects is written back, at position 1.
		args(1) = allowedEffects
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef data As VB6DataObject, ByRef allowedEffects As Integer)

	Public Sub EventHandler(ByRef data As VB6DataObject, ByRef allowedEffects As Integer)
		Dim params() As Object = {data, allowedEffects}
		Interceptor.DispatchEvent(params)
		data = data
		' allowedEffects is read from position 1 once dispatch returns.
		allowedEffects = CType(params(1), Integer)
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef data As VB6DataObject, ByRef allowedEffects As Integer)
		Dim params() As Object = {data, allowedEffects}
		VB6Utils.DispatchEvent(sender, eventName, params)
		data = data
		allowedEffects = CType(params(1), Integer)
	End Sub
End Class


Public Class VB6PanelEventDispatcher
	Inherits VB6EventDispatcherBase

	''' <summary>
	''' Nothing is written back, because the only argument is ByVal in both signatures.
	''' </summary>
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		Dim panel As VB6Panel = CType(args(0), VB6Panel)
		If (index < 0) Then
			CType(handler, VB6PanelEventHandler).Invoke(panel)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, panel)
		End If
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal panel As VB6Panel)

	Public Sub EventHandler(ByVal panel As VB6Panel)
		' With no ByRef arguments the array is built inline and dropped after dispatch.
		Interceptor.DispatchEvent(New Object() {panel})
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal panel As VB6Panel)
		VB6Utils.DispatchEvent(sender, eventName, New Object() {panel})
	End Sub
End Class


Public Class VB6ProgressChangeEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' Both values are only read here; a progressMax of 0 is passed on as it is, with no check.
		Dim progress As Integer = CType(args(0), Integer)
		Dim progressMax As Integer = CType(args(1), Integer)
		If (index < 0) Then
			CType(handler, VB6ProgressChangeEventHandler).Invoke(progress, progressMax)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, progress, progressMax)
		End If
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal progress As Integer, ByVal progressMax As Integer)

	Public Sub EventHandler(ByVal progress As Integer, ByVal progressMax As Integer)
		' Nothing is read back, because both arguments are ByVal.
		Interceptor.DispatchEvent(New Object() {progress, progressMax})
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal progress As Integer, ByVal progressMax As Integer)
		VB6Utils.DispatchEvent(sender, eventName, New Object() {progress, progressMax})
	End Sub
End Class


Public Class VB6QueryUnloadEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' cancel is a Short here; a boxed Boolean True converts through CType to -1.
		Dim cancel As Short = CType(args(0), Short)
		Dim unloadMode As Short = CType(args(1), Short)
		If (index < 0) Then
			CType(handler, VB6QueryUnloadEventHandler).Invoke(cancel, unloadMode)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, cancel, unloadMode)
		End If
		' Only cancel is copied back, although EventHandler and Raise read both positions; a
		' change the handler makes to unloadMode stays in the local.
		args(0) = cancel
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef cancel As Short, ByRef unloadMode As Short)

	Public Sub EventHandler(ByRef cancel As Short, ByRef unloadMode As Short)
		Dim params() As Object = {cancel, unloadMode}
		Interceptor.DispatchEvent(params)
		cancel = CType(params(0), Short)
		unloadMode = CType(params(1), Short)
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef cancel As Short, ByRef unloadMode As Short)
		Dim params() As Object = {cancel, unloadMode}
		VB6Utils.DispatchEvent(sender, eventName, params)
		cancel = CType(params(0), Short)
		unloadMode = CType(params(1), Short)
	End Sub
End Class


Public Class VB6RemoteDataErrorEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		Dim number As Integer = CType(args(0), Integer)
		' CType to String converts non-strings, so a boxed Integer 5 becomes "5"; a Nothing entry
		' stays Nothing.
		Dim description As String = CType(args(1), String)
		Dim scode As Integer = CType(args(2), Integer)
		Dim source As String = CType(args(3), String)
		Dim helpFile As String = CType(args(4), String)
		Dim helpContext As Integer = CType(args(5), Integer)
		Dim cancelDisplay As Boolean = CType(args(6), Boolean)
		If (index < 0) Then
			CType(handler, VB6RemoteDataErrorEventHandler).Invoke(number, description, scode, source, helpFile, helpContext, cancelDisplay)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, number, description, scode, source, helpFile, helpContext, cancelDisplay)
		End If
		' description (position 1) and cancelDisplay (position 6) are the only ByRef parameters,
		' so they are the only values written back.
		args(1) = description
		args(6) = cancelDisplay
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal number As Integer, ByRef description As String, ByVal scode As Integer, ByVal source As String, ByVal helpFile As String, ByVal helpContext As Integer, ByRef cancelDisplay As Boolean)

	Public Sub EventHandler(ByVal number As Integer, ByRef description As String, ByVal scode As Integer, ByVal source As String, ByVal helpFile As String, ByVal helpContext As Integer, ByRef cancelDisplay As Boolean)
		Dim params() As Object = {number, description, scode, source, helpFile, helpContext, cancelDisplay}
		Interceptor.DispatchEvent(params)
		' The read-back uses the same positions, 1 and 6; the other five positions are ignored
		' after dispatch.
		description = CType(params(1), String)
		cancelDisplay = CType(params(6), Boolean)
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal number As Integer, ByRef description As String, ByVal scode As Integer, ByVal source As String, ByVal helpFile As String, ByVal helpContext As Integer, ByRef cancelDisplay As Boolean)
		Dim params() As Object = {number, description, scode, source, helpFile, helpContext, cancelDisplay}
		VB6Utils.DispatchEvent(sender, eventName, params)
		description = CType(params(1), String)
		cancelDisplay = CType(params(6), Boolean)
	End Sub
End Class


Public Class VB6SelChangeEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' The two dates go through VB6Methods.CDate6 rather than CType, unlike every other
		' conversion in these dispatchers.
		Dim startDate As Date = VB6Methods.CDate6(args(0))
		Dim endDate As Date = VB6Methods.CDate6(args(1))
		Dim cancel As Boolean = CType(args(2), Boolean)
		If (index < 0) Then
			CType(handler, VB6SelChangeEventHandler).Invoke(startDate, endDate, cancel)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, startDate, endDate, cancel)
		End If
		' cancel is at position 2, after the two dates, and is the only value written back.
		args(2) = cancel
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal startDate As Date, ByVal endDate As Date, ByRef cancel As Boolean)

	Public Sub EventHandler(ByVal startDate As Date, ByVal endDate As Date, ByRef cancel As Boolean)
		Dim params() As Object = {startDate, endDate, cancel}
		Interceptor.DispatchEvent(params)
		' Only position 2 is read back; the dates are ByVal.
		cancel = CType(params(2), Boolean)
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal startDate As Date, ByVal endDate As Date, ByRef cancel As Boolean)
		Dim params() As Object = {startDate, endDate, cancel}
		VB6Utils.DispatchEvent(sender, eventName, params)
		cancel = CType(params(2), Boolean)
	End Sub
End Class


Public Class VB6SettingChangedEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' A single ByVal argument, so there is no write-back.
		Dim item As Short = CType(args(0), Short)
		If (index < 0) Then
			CType(handler, VB6SettingChangedEventHandler).Invoke(item)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, item)
		End If
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal item As Short)

	Public Sub EventHandler(ByVal item As Short)
		Interceptor.DispatchEvent(New Object() {item})
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal item As Short)
		VB6Utils.DispatchEvent(sender, eventName, New Object() {item})
	End Sub
End Class


Public Class VB6ShortEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' Same shape as the setting-changed dispatcher, with a generic Short value.
		Dim value As Short = CType(args(0), Short)
		If (index < 0) Then
			CType(handler, VB6ShortEventHandler).Invoke(value)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, value)
		End If
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal value As Short)

	Public Sub EventHandler(ByVal value As Short)
		Interceptor.DispatchEvent(New Object() {value})
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal value As Short)
		VB6Utils.DispatchEvent(sender, eventName, New Object() {value})
	End Sub
End Class


Public Class VB6StringEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' CType turns a non-string entry into its string form before the handler sees it.
		Dim name As String = CType(args(0), String)
		If (index < 0) Then
			CType(handler, VB6StringEventHandler).Invoke(name)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, name)
		End If
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal name As String)

	Public Sub EventHandler(ByVal name As String)
		Interceptor.DispatchEvent(New Object() {name})
	End Sub

	''' <summary>
	''' The argument is named value here and name in EventHandler; either way it fills position 0.
	''' </summary>
	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal value As String)
		VB6Utils.DispatchEvent(sender, eventName, New Object() {value})
	End Sub
End Class


Public Class VB6TreeNodeEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' node must be a VB6Node or Nothing; Nothing is passed on to the handler unchanged.
		Dim node As VB6Node = CType(args(0), VB6Node)
		If (index < 0) Then
			CType(handler, VB6TreeNodeEventHandler).Invoke(node)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, node)
		End If
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal node As VB6Node)

	Public Sub EventHandler(ByVal node As VB6Node)
		Interceptor.DispatchEvent(New Object() {node})
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal node As VB6Node)
		VB6Utils.DispatchEvent(sender, eventName, New Object() {node})
	End Sub
End Class


Public Class VB6UpdatePageStatusEventDispatcher
	Inherits VB6EventDispatcherBase

	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
		' All three are plain Object, so unboxing here cannot fail; only the cast of handler can.
		Dim pDisp As Object = args(0)
		Dim nPage As Object = args(1)
		Dim fDone As Object = args(2)
		If (index < 0) Then
			CType(handler, VB6UpdatePageStatusEventHandler).Invoke(pDisp, nPage, fDone)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, pDisp, nPage, fDone)
		End If
		' pDisp at position 0 is ByVal and not written back; nPage and fDone at positions 1 and 2
		' are.
		args(1) = nPage
		args(2) = fDone
	End Sub
	Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal pDisp As Object, ByRef nPage As Object, ByRef fDone As Object)

	Public Sub EventHandler(ByVal pDisp As Object, ByRef nPage As Object, ByRef fDone As Object)
		Dim params() As Object = {pDisp, nPage, fDone}
		Interceptor.DispatchEvent(params)
		nPage = params(1)
		fDone = params(2)
	End Sub

	Public Overloads Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal pDisp As Object, ByRef nPage As Object, ByRef fDone As Object)
		Dim params() As Object = {pDisp, nPage, fDone}
		VB6Utils.DispatchEvent(sender, eventName, params)
		' nPage and fDone are read back without conversion, so the caller gets whatever object the
		' array holds.
		nPage = params(1)
		fDone = params(2)
	End Sub
End Class


End Namespace
