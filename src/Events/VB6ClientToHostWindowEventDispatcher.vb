' Relays an event with two ByRef Integer values, cx and cy. Dispatch invokes the single or
' control-array handler and writes both values back to slots 0 and 1. EventHandler and Raise box
' the pair, dispatch it and read both slots back, so a handler can adjust the values for the
' caller.
Namespace Events

Public Class VB6ClientToHostWindowEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef cx As Integer, ByRef cy As Integer)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim cx As Integer = CType(args(0), Integer)
        Dim cy As Integer = CType(args(1), Integer)

        If index < 0 Then
            CType(handler, VB6ClientToHostWindowEventHandler).Invoke(cx, cy)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, cx, cy)
        End If

        ' The slots must keep cx before cy in every entry point, or the two values would be
        ' swapped.
        args(0) = cx
        args(1) = cy
    End Sub

    Public Sub EventHandler(ByRef cx As Integer, ByRef cy As Integer)
        Dim args() As Object = New Object() {cx, cy}
        Interceptor.DispatchEvent(args)
        cx = CType(args(0), Integer)
        cy = CType(args(1), Integer)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef cx As Integer, ByRef cy As Integer)
        Dim args() As Object = New Object() {cx, cy}
        VB6Utils.DispatchEvent(sender, eventName, args)
        cx = CType(args(0), Integer)
        cy = CType(args(1), Integer)
    End Sub
End Class
End Namespace
