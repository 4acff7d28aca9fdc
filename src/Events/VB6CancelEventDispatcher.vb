' Relays an event with one ByRef Boolean cancel flag. Dispatch invokes the single or control-array
' handler and stores the flag back in slot 0. EventHandler and Raise box the flag, dispatch it and
' read slot 0 back, so a handler can set it for the caller.
Namespace Events

Public Class VB6CancelEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef cancel As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim cancel As Boolean = CType(args(0), Boolean)

        If index < 0 Then
            CType(handler, VB6CancelEventHandler).Invoke(cancel)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, cancel)
        End If

        ' A cancel set by the handler reaches the caller only through this write-back.
        args(0) = cancel
    End Sub

    Public Sub EventHandler(ByRef cancel As Boolean)
        Dim args() As Object = New Object() {cancel}
        Interceptor.DispatchEvent(args)
        cancel = CType(args(0), Boolean)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef cancel As Boolean)
        Dim args() As Object = New Object() {cancel}
        VB6Utils.DispatchEvent(sender, eventName, args)
        cancel = CType(args(0), Boolean)
    End Sub
End Class
End Namespace
