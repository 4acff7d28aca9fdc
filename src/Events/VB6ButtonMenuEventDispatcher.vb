' Relays an event that carries one VB6ButtonMenu. Dispatch casts the handler to the single-control
' delegate for a negative index, or to the control-array delegate otherwise. EventHandler and
' Raise box the menu item and dispatch it, and nothing is returned to them.
Namespace Events

Public Class VB6ButtonMenuEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal buttonMenu As VB6ButtonMenu)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim buttonMenu As VB6ButtonMenu = CType(args(0), VB6ButtonMenu)

        ' A handler of the wrong delegate type for this index fails at the CType cast.
        If index < 0 Then
            CType(handler, VB6ButtonMenuEventHandler).Invoke(buttonMenu)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, buttonMenu)
        End If
    End Sub

    Public Sub EventHandler(ByVal buttonMenu As VB6ButtonMenu)
        Dim args() As Object = New Object() {buttonMenu}
        Interceptor.DispatchEvent(args)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal buttonMenu As VB6ButtonMenu)
        Dim args() As Object = New Object() {buttonMenu}
        VB6Utils.DispatchEvent(sender, eventName, args)
    End Sub
End Class
End Namespace
