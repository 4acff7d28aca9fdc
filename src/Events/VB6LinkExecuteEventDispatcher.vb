' Dispatches the link-execute event, in which a handler receives a command string and may change
' it and set a cancel value, with both returned ByRef. Raise accepts an IVB6ComponentContainer as
' its sender rather than an IVB6Component.
Imports VBLibrary.FrameworkUtils

Namespace Events
Public Class VB6LinkExecuteEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByRef cmd As String, ByRef cance As Int16)
	Public Sub EventHandler(ByRef cmd As String, ByRef cancel As Int16)
		Dim args() As Object = New Object() {cmd, cancel}

		Interceptor.DispatchEvent(args)

		cmd = CStr(args(0))
		cancel = CShort(args(1))
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim cmd As String = CStr(args(0))
		Dim cancel As Int16 = CShort(args(1))

		If (index < 0) Then
			CType(handler, VB6LinkExecuteEventHandler).Invoke(cmd, cancel)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, cmd, cancel)
		End If

		' Both values are written back because the handler may alter either of them; EventHandler
		' and Raise then read slot 0 and slot 1.
		args(0) = cmd : args(1) = cancel
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6ComponentContainer, ByVal eventName As String, ByRef cmd As String, ByRef cancel As Int16)
		Dim args() As Object = New Object() {cmd, cancel}

		VB6Utils.DispatchEvent(sender, eventName, args)

		cmd = CStr(args(0))
		cancel = CShort(args(1))
	End Sub
End Class

End Namespace
