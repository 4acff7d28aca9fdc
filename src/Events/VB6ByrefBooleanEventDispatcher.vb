' Relays an event with one ByRef Boolean. Dispatch invokes the single or control-array handler and
' stores the possibly changed value back in slot 0. EventHandler and Raise box the value, dispatch
' it and copy slot 0 back into their ByRef parameter.
Namespace Events

Public Class VB6ByrefBooleanEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef value As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim value As Boolean = CType(args(0), Boolean)

        If index < 0 Then
            CType(handler, VB6ByrefBooleanEventHandler).Invoke(value)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, value)
        End If

        ' Without this write-back, a change made by the handler would stay in the local copy and
        ' never reach the caller.
        args(0) = value
    End Sub

    Public Sub EventHandler(ByRef value As Boolean)
        Dim args() As Object = New Object() {value}
        Interceptor.DispatchEvent(args)
        value = CType(args(0), Boolean)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef value As Boolean)
        Dim args() As Object = New Object() {value}
        VB6Utils.DispatchEvent(sender, eventName, args)
        value = CType(args(0), Boolean)
    End Sub
End Class
End Namespace
