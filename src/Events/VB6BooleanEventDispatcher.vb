' Relays an event with one Boolean value passed by value. Dispatch chooses the single or
' control-array handler from the sign of the index. EventHandler and Raise only box the value and
' dispatch it, and nothing is read back.
Namespace Events

Public Class VB6BooleanEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal value As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim value As Boolean = CType(args(0), Boolean)

        ' A negative index selects the single-control delegate. Any other value passes the index
        ' to the array delegate.
        If index < 0 Then
            CType(handler, VB6BooleanEventHandler).Invoke(value)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, value)
        End If
    End Sub

    Public Sub EventHandler(ByVal value As Boolean)
        Dim args() As Object = New Object() {value}
        Interceptor.DispatchEvent(args)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal value As Boolean)
        Dim args() As Object = New Object() {value}
        VB6Utils.DispatchEvent(sender, eventName, args)
    End Sub
End Class
End Namespace
