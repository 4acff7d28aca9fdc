' Dispatches three device events to subscriber delegates. Values come either from the control's
' own event, through EventHandler and the Interceptor, or from a named event on a component,
' through Raise and VB6Utils.DispatchEvent. Dispatch converts each Object in args back to its
' typed parameter by position and picks the single-control or control-array delegate by the sign
' of index. Only the cancellable event has a ByRef value, so only that class packs an array, lets
' Dispatch overwrite its last slot and reads it back. The other two pass their values as separate
' arguments and return nothing.
Imports VBLibrary.FrameworkUtils

Namespace Events
Public Class VB6DeviceCancelEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal deviceType As Int32, ByVal deviceID As Int32, ByVal deviceName As String, ByVal deviceData As Int32, ByRef cancel As Boolean)
	Public Sub EventHandler(ByVal deviceType As Int32, ByVal deviceID As Int32, ByVal deviceName As String, ByVal deviceData As Int32, ByRef cancel As Boolean)
		' cancel sits last, at position 4, and that is the only slot read back after dispatch. The
		' four device values are not copied back even if a handler changes them.
		Dim args() As Object = New Object() {deviceType, deviceID, deviceName, deviceData, cancel}

		Interceptor.DispatchEvent(args)

		cancel = CBool(args(4))
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim deviceType As Int32 = CInt(args(0))
		Dim deviceID As Int32 = CInt(args(1))
		Dim deviceName As String = CStr(args(2))
		Dim deviceData As Int32 = CInt(args(3))
		Dim cancel As Boolean = CBool(args(4))

		If (index < 0) Then
			CType(handler, VB6DeviceCancelEventHandler).Invoke(deviceType, deviceID, deviceName, deviceData, cancel)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, deviceType, deviceID, deviceName, deviceData, cancel)
		End If

		' Only cancel is stored back. If a handler sets cancel to True, args(4) becomes True, and
		' Raise or EventHandler then returns True to its own caller.
		args(4) = cancel
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal deviceType As Int32, ByVal deviceID As Int32, ByVal deviceName As String, ByVal deviceData As Int32, ByRef cancel As Boolean)
		Dim args() As Object = New Object() {deviceType, deviceID, deviceName, deviceData, cancel}

		VB6Utils.DispatchEvent(sender, eventName, args)

		cancel = CBool(args(4))
	End Sub
End Class

Public Class VB6DeviceEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal deviceType As Int32, ByVal deviceID As Int32, ByVal deviceName As String, ByVal deviceData As Int32)
	Public Sub EventHandler(ByVal deviceType As Int32, ByVal deviceID As Int32, ByVal deviceName As String, ByVal deviceData As Int32)
		' The values are passed as separate arguments, so nothing a handler does to them comes
		' back here.
		Interceptor.DispatchEvent(deviceType, deviceID, deviceName, deviceData)
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim deviceType As Int32 = CInt(args(0))
		Dim deviceID As Int32 = CInt(args(1))
		Dim deviceName As String = CStr(args(2))
		Dim deviceData As Int32 = CInt(args(3))

		If (index < 0) Then
			CType(handler, VB6DeviceEventHandler).Invoke(deviceType, deviceID, deviceName, deviceData)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, deviceType, deviceID, deviceName, deviceData)
		End If
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal deviceType As Int32, ByVal deviceID As Int32, ByVal deviceName As String, ByVal deviceData As Int32)
		VB6Utils.DispatchEvent(sender, eventName, deviceType, deviceID, deviceName, deviceData)
	End Sub
End Class

Public Class VB6DeviceOtherEventDispatcher : Inherits VB6EventDispatcherBase
	''' <summary>
	''' In this event, eventName is data supplied with the event, not the name of the event being
	''' raised. Raise below calls it deviceEventName because Raise's own eventName selects which
	''' event to fire.
	''' </summary>
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal deviceType As Int32, ByVal eventName As String, ByVal dataPointer As Int32)
	Public Sub EventHandler(ByVal deviceType As Int32, ByVal eventName As String, ByVal dataPointer As Int32)
		Interceptor.DispatchEvent(deviceType, eventName, dataPointer)
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim deviceType As Int32 = CInt(args(0))
		Dim deviceEventName As String = CStr(args(1))
		Dim dataPointer As Int32 = CInt(args(2))

		If (index < 0) Then
			CType(handler, VB6DeviceOtherEventHandler).Invoke(deviceType, deviceEventName, dataPointer)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, deviceType, deviceEventName, dataPointer)
		End If
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal deviceType As Int32, ByVal deviceEventName As String, ByVal dataPointer As Int32)
		VB6Utils.DispatchEvent(sender, eventName, deviceType, deviceEventName, dataPointer)
	End Sub
End Class


End Namespace
