Imports VBLibrary.FrameworkUtils

Namespace Events
''' <summary>
''' Dispatches the masked edit box's ValidationError event. Handlers may change both the invalid
''' text and the start position; the changed values reach the caller of Raise.
''' </summary>
Public Class VB6ValidationErrorEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByRef invalidText As String, ByRef startPosition As Int16)
	Public Sub EventHandler(ByRef invalidText As String, ByRef startPosition As Int16)
		Dim args() As Object = New Object() {invalidText, startPosition}

		Interceptor.DispatchEvent(args)

		invalidText = CStr(args(0))
		startPosition = CShort(args(1))
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim invalidText As String = CStr(args(0))
		Dim startPosition As Int16 = CShort(args(1))

		If (index < 0) Then
			CType(handler, VB6ValidationErrorEventHandler).Invoke(invalidText, startPosition)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, invalidText, startPosition)
		End If

		args(0) = invalidText : args(1) = startPosition
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef invalidText As String, ByRef startPosition As Int16)
		Dim args() As Object = New Object() {invalidText, startPosition}

		VB6Utils.DispatchEvent(sender, eventName, args)

		invalidText = CStr(args(0))
		startPosition = CShort(args(1))
	End Sub
End Class
End Namespace
