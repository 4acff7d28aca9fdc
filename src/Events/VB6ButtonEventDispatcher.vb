' Relays an event that carries one VB6Button. Dispatch invokes the single-control handler for a
' negative index and the control-array handler otherwise. EventHandler and Raise box the button
' and dispatch it without reading anything back.
Namespace Events

Public Class VB6ButtonEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal button As VB6Button)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim button As VB6Button = CType(args(0), VB6Button)

        ' The sign of the index decides which delegate type the handler is cast to.
        If index < 0 Then
            CType(handler, VB6ButtonEventHandler).Invoke(button)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, button)
        End If
    End Sub

    Public Sub EventHandler(ByVal button As VB6Button)
        Dim args() As Object = New Object() {button}
        Interceptor.DispatchEvent(args)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal button As VB6Button)
        Dim args() As Object = New Object() {button}
        VB6Utils.DispatchEvent(sender, eventName, args)
    End Sub
End Class
End Namespace
