' Dispatches the date picker's format event, in which a handler receives a callback field and
' supplies the formatted string through a ByRef parameter. EventHandler and Raise pack both values
' into one array, Dispatch stores the handler's string back into the second slot, and the caller
' copies it out.
Imports VBLibrary.FrameworkUtils
Namespace Events
Public Class VB6DTPickerFormatEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal callbackField As String, ByRef formattedString As String)
	Public Sub EventHandler(ByVal callbackField As String, ByRef formattedString As String)
		Dim args() As Object = New Object() {callbackField, formattedString}

		Interceptor.DispatchEvent(args)

		formattedString = CStr(args(1))
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim callbackField As String = CStr(args(0))
		Dim formattedString As String = CStr(args(1))

		If (index < 0) Then
			' DirectCast requires handler to actually be this delegate type, and a mismatch throws
			' InvalidCastException.
			DirectCast(handler, VB6DTPickerFormatEventHandler).Invoke(callbackField, formattedString)
		Else
			DirectCast(handler, ArrayEventHandler).Invoke(index, callbackField, formattedString)
		End If

		args(1) = formattedString
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal callbackField As String, ByRef formattedString As String)
		Dim args() As Object = New Object() {callbackField, formattedString}

		VB6Utils.DispatchEvent(sender, eventName, args)

		formattedString = CStr(args(1))
	End Sub
End Class


End Namespace
