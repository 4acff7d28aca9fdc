' Relays an event that carries one VB6AsyncProperty. Dispatch calls the single-control handler
' when the index is negative and the control-array handler otherwise. EventHandler and Raise box
' the property into a one-element array, dispatch it and read slot 0 back.
Namespace Events

Public Class VB6AsyncPropertyEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef prop As VB6AsyncProperty)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim prop As VB6AsyncProperty = CType(args(0), VB6AsyncProperty)

        If index < 0 Then
            CType(handler, VB6AsyncPropertyEventHandler).Invoke(prop)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, prop)
        End If

        ' Storing the local back makes any replacement made by the handler visible to the ByRef
        ' caller.
        args(0) = prop
    End Sub

    Public Sub EventHandler(ByRef prop As VB6AsyncProperty)
        Dim args() As Object = New Object() {prop}
        Interceptor.DispatchEvent(args)
        prop = CType(args(0), VB6AsyncProperty)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef prop As VB6AsyncProperty)
        Dim args() As Object = New Object() {prop}
        VB6Utils.DispatchEvent(sender, eventName, args)
        prop = CType(args(0), VB6AsyncProperty)
    End Sub
End Class
End Namespace
