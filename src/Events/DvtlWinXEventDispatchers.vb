' Dispatches list-view header and item events, each of which carries one object, to subscriber
' delegates. Nothing is passed ByRef, so EventHandler and Raise hand the object on without reading
' anything back. Dispatch only casts args(0) and chooses the delegate type by the sign of index.
Imports VBLibrary.FrameworkUtils
Imports VB = Microsoft.VisualBasic
Namespace Events
Public Class VB6ColumnHeaderEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal header As VB6ColumnHeader)
	Public Sub EventHandler(ByVal header As VB6ColumnHeader)
		Interceptor.DispatchEvent(header)
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		' CType on a reference type checks the runtime type, so args(0) must be a VB6ColumnHeader
		' or Nothing. Any other object throws InvalidCastException.
		Dim header As VB6ColumnHeader = CType(args(0), VB6ColumnHeader)

		If (index < 0) Then
			CType(handler, VB6ColumnHeaderEventHandler).Invoke(header)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, header)
		End If
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal header As VB6ColumnHeader)
		VB6Utils.DispatchEvent(sender, eventName, header)
	End Sub
End Class

Public Class VB6ListItemEventDispatcher : Inherits VB6EventDispatcherBase
	Public Delegate Sub ArrayEventHandler(ByRef index As Int16, ByVal item As VB6ListItem)
	Public Sub EventHandler(ByVal item As VB6ListItem)
		Interceptor.DispatchEvent(item)
	End Sub
	Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Int16, ByVal ParamArray args() As Object)
		Dim item As VB6ListItem = CType(args(0), VB6ListItem)

		If (index < 0) Then
			CType(handler, VB6ListItemEventHandler).Invoke(item)
		Else
			CType(handler, ArrayEventHandler).Invoke(index, item)
		End If
	End Sub
	Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal item As VB6ListItem)
		VB6Utils.DispatchEvent(sender, eventName, item)
	End Sub
End Class


End Namespace
