' Passes three control events to subscriber delegates. EventHandler forwards the event's values to
' the Interceptor, and the shared Raise sends them to VB6Utils.DispatchEvent for a named event on
' a component. Dispatch takes a subscriber delegate and the values as an Object array, then
' invokes the delegate. Dispatch reads args by position, so the order used when building the
' arrays must match the order it unpacks them. In the data event both values are ByRef, so they
' travel in one array that Dispatch overwrites after the handler returns.
Imports VBLibrary.FrameworkUtils
Imports VB = Microsoft.VisualBasic
Namespace Events
Public Class VB6CommandStateChangeEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal command As Int32, ByVal enable As Boolean)
	Public Sub EventHandler(ByVal command As Int32, ByVal enable As Boolean)
		Interceptor.DispatchEvent(command, enable)
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim command As Int32 = CInt(args(0))
		Dim enable As Boolean = CBool(args(1))

		' A negative index marks a handler for a single control, which is invoked through the
		' plain event delegate. Zero or more marks a control-array member, so ArrayEventHandler
		' receives the index first; for example, index 2 calls handler(2, command, enable). A
		' delegate of the other type makes the cast throw.
		If (index < 0) Then
			CType(handler, VB6CommandStateChangeEventHandler).Invoke(command, enable)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, command, enable)
		End If
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal command As Int32, ByVal enable As Boolean)
		VB6Utils.DispatchEvent(sender, eventName, command, enable)
	End Sub
End Class

Public Class VB6ConfigChangedEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal oldConfigNum As Int32, ByVal newConfigNum As Int32)
	Public Sub EventHandler(ByVal oldConfigNum As Int32, ByVal newConfigNum As Int32)
		Interceptor.DispatchEvent(oldConfigNum, newConfigNum)
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim oldConfigNum As Int32 = CInt(args(0))
		Dim newConfigNum As Int32 = CInt(args(1))

		If (index < 0) Then
			CType(handler, VB6ConfigChangedEventHandler).Invoke(oldConfigNum, newConfigNum)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, oldConfigNum, newConfigNum)
		End If
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal oldConfigNum As Int32, ByVal newConfigNum As Int32)
		VB6Utils.DispatchEvent(sender, eventName, oldConfigNum, newConfigNum)
	End Sub
End Class

Public Class VB6DataEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByRef dataErr As Int16, ByRef response As Int16)
	Public Sub EventHandler(ByRef dataErr As Int16, ByRef response As Int16)
		' The array is passed whole rather than as separate values, so the values Dispatch writes
		' into it can be read back into the ByRef parameters below.
		Dim args() As Object = New Object() {dataErr, response}

		Interceptor.DispatchEvent(args)

		dataErr = CShort(args(0))
		response = CShort(args(1))
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim dataErr As Int16 = CShort(args(0))
		Dim response As Int16 = CShort(args(1))

		If (index < 0) Then
			CType(handler, VB6DataEventHandler).Invoke(dataErr, response)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, dataErr, response)
		End If

		' The handler received the locals ByRef, so anything it assigned is now in them. Storing
		' them into args is what returns the change to EventHandler or Raise.
		args(0) = dataErr : args(1) = response
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef dataErr As Int16, ByRef response As Int16)
		Dim args() As Object = New Object() {dataErr, response}

		VB6Utils.DispatchEvent(sender, eventName, args)

		dataErr = CShort(args(0))
		response = CShort(args(1))
	End Sub
End Class


End Namespace
