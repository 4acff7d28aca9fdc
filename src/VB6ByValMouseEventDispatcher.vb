' Routes mouse events whose button, shift and coordinates are passed by value. EventHandler and
' Raise pack the four values in the order button, shift, x, y. Dispatch unpacks them and calls a
' plain handler for a negative index, and otherwise an ArrayEventHandler that also receives the
' index by reference.
Imports VBLibrary.Events
Imports VBLibrary.VB6Utils

Public Class VB6ByValMouseEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal Button As Short, ByVal Shift As Short, ByVal X As Single, ByVal Y As Single)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)

        ' CType converts each boxed value, so a boxed Integer 1 becomes Short 1. A value outside
        ' the Short range throws OverflowException.
        Dim Button As Short = CType(args(0), Short)
        Dim Shift As Short = CType(args(1), Short)
        Dim X As Single = CType(args(2), Single)
        Dim Y As Single = CType(args(3), Single)

        If index < 0 Then
            CType(handler, VB6ByValMouseEventHandler).Invoke(Button, Shift, X, Y)
        Else
            CType(handler, VB6ByValMouseEventDispatcher.ArrayEventHandler).Invoke(index, Button, Shift, X, Y)
        End If

    End Sub

    Public Sub EventHandler(ByVal Button As Short, ByVal Shift As Short, ByVal X As Single, ByVal Y As Single)

        Interceptor.DispatchEvent(New Object() {Button, Shift, X, Y})

    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal button As Short, ByVal shift As Short, ByVal x As Single, ByVal y As Single)

        VBLibrary.VB6Utils.DispatchEvent(sender, eventName, New Object() {button, shift, x, y})

    End Sub

End Class
