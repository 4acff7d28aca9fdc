' Relays a key-down callback with a key code, a shift state, a field name and a ByRef date.
' Dispatch reads all four slots, invokes the single or control-array handler and writes back only
' the date. EventHandler and Raise pack the four values and restore the date from slot 3
' afterward.
Namespace Events

Public Class VB6CallbackKeyDownEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal keyCode As Short, ByVal shift As Short, ByVal callbackField As String, ByRef callbackDate As Date)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim keyCode As Short = CType(args(0), Short)
        Dim shift As Short = CType(args(1), Short)
        Dim callbackField As String = CType(args(2), String)
        ' Slot 3 is converted with VB6Methods.CDate6 rather than CType. EventHandler and Raise use
        ' the same conversion when they read the date back.
        Dim callbackDate As Date = VB6Methods.CDate6(args(3))

        If index < 0 Then
            CType(handler, VB6CallbackKeyDownEventHandler).Invoke(keyCode, shift, callbackField, callbackDate)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, keyCode, shift, callbackField, callbackDate)
        End If

        ' callbackDate is the only ByRef value, so slot 3 is the only slot written back.
        args(3) = callbackDate
    End Sub

    Public Sub EventHandler(ByVal keyCode As Short, ByVal shift As Short, ByVal callbackField As String, ByRef callbackDate As Date)
        Dim args() As Object = New Object() {keyCode, shift, callbackField, callbackDate}
        Interceptor.DispatchEvent(args)
        callbackDate = VB6Methods.CDate6(args(3))
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal keyCode As Short, ByVal shift As Short, ByVal callbackField As String, ByRef callbackDate As Date)
        Dim args() As Object = New Object() {keyCode, shift, callbackField, callbackDate}
        VB6Utils.DispatchEvent(sender, eventName, args)
        callbackDate = VB6Methods.CDate6(args(3))
    End Sub
End Class
End Namespace
