' Dispatches document-completion and file-download events to subscriber delegates. The values come
' from the control's event through EventHandler and the Interceptor, or from a named component
' event through Raise and VB6Utils.DispatchEvent. Dispatch reads the values from args by position
' and writes the second one back after the handler runs.
Imports VBLibrary.FrameworkUtils

Namespace Events
Public Class VB6DocumentCompleteEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal pDisp As Object, ByRef url As Object)
	Public Sub EventHandler(ByVal pDisp As Object, ByRef url As Object)
		Dim args() As Object = New Object() {pDisp, url}

		Interceptor.DispatchEvent(args)

		' url is an Object and is returned as it stands, with no conversion.
		url = args(1)
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim pDisp As Object = args(0)
		Dim url As Object = args(1)

		If (index < 0) Then
			CType(handler, VB6DocumentCompleteEventHandler).Invoke(pDisp, url)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, pDisp, url)
		End If

		args(1) = url
	End Sub
	''' <summary>
	''' Here url is taken ByVal and sent as a separate argument, so a handler's change to it does
	''' not reach this caller, unlike in EventHandler above.
	''' </summary>
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal pDisp As Object, ByVal url As Object)
		VB6Utils.DispatchEvent(sender, eventName, pDisp, url)
	End Sub
End Class

Public Class VB6FileDownloadEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal activeDocument As Boolean, ByRef cancel As Boolean)
	Public Sub EventHandler(ByVal activeDocument As Boolean, ByRef cancel As Boolean)
		Dim args() As Object = New Object() {activeDocument, cancel}

		Interceptor.DispatchEvent(args)

		cancel = CBool(args(1))
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim activeDocument As Boolean = CBool(args(0))
		Dim cancel As Boolean = CBool(args(1))

		If (index < 0) Then
			CType(handler, VB6FileDownloadEventHandler).Invoke(activeDocument, cancel)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, activeDocument, cancel)
		End If

		' Writing cancel back lets a download handler's decision reach the caller's ByRef flag.
		args(1) = cancel
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal activeDocument As Boolean, ByRef cancel As Boolean)
		Dim args() As Object = New Object() {activeDocument, cancel}

		VB6Utils.DispatchEvent(sender, eventName, args)

		cancel = CBool(args(1))
	End Sub
End Class


End Namespace
