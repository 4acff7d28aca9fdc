' Relays an event with one ByRef String. Dispatch invokes the single or control-array handler and
' stores the possibly replaced string in slot 0. EventHandler and Raise box the string, dispatch
' it and read slot 0 back into their ByRef parameter.
Namespace Events

Public Class VB6ByrefStringEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef value As String)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim value As String = CType(args(0), String)

        If index < 0 Then
            CType(handler, VB6ByrefStringEventHandler).Invoke(value)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, value)
        End If

        ' Strings cannot be changed in place, so a new string from the handler reaches the caller
        ' only through this slot.
        args(0) = value
    End Sub

    Public Sub EventHandler(ByRef value As String)
        Dim args() As Object = New Object() {value}
        Interceptor.DispatchEvent(args)
        value = CType(args(0), String)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef value As String)
        Dim args() As Object = New Object() {value}
        VB6Utils.DispatchEvent(sender, eventName, args)
        value = CType(args(0), String)
    End Sub
End Class
End Namespace
