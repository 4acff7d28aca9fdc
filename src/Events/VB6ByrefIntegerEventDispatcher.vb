' Relays an event with one ByRef Integer. Dispatch picks the handler by the sign of the index and
' returns the handler's value through slot 0. EventHandler and Raise box the value, dispatch it
' and convert slot 0 back into their ByRef parameter.
Namespace Events

Public Class VB6ByrefIntegerEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef value As Integer)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim value As Integer = CType(args(0), Integer)

        If index < 0 Then
            CType(handler, VB6ByrefIntegerEventHandler).Invoke(value)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, value)
        End If

        ' Returns the handler's result through the shared array, because the boxed value itself
        ' cannot be changed in place.
        args(0) = value
    End Sub

    Public Sub EventHandler(ByRef value As Integer)
        Dim args() As Object = New Object() {value}
        Interceptor.DispatchEvent(args)
        value = CType(args(0), Integer)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef value As Integer)
        Dim args() As Object = New Object() {value}
        VB6Utils.DispatchEvent(sender, eventName, args)
        value = CType(args(0), Integer)
    End Sub
End Class
End Namespace
