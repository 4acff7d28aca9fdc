' Moves a transition-prepare event's three values (transition type, duration, tag) between a
' packed object array and typed handlers. Dispatch unpacks the array and calls a single or indexed
' handler. It then writes the first two slots back, so the handler's ByRef changes reach the
' caller. EventHandler and Raise pack their typed arguments into such an array, send it on, and
' copy the first two slots back into their ByRef parameters.
Option Strict On
Option Explicit On

Imports VBLibrary.Events

Public Class VB6TransitionPrepareEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' args must hold at least three elements in the order type, duration, tag, or indexing
        ' throws.
        Dim param0 As ActiveTransition.Constants_TransitionType = CType(args(0), ActiveTransition.Constants_TransitionType)
        Dim param1 As Integer = CInt(args(1))
        Dim param2 As Object = args(2)
        ' A negative index selects the plain delegate. For example, index -1 calls
        ' VB6TransitionPrepareEventHandler, while index 2 calls ArrayEventHandler with 2 as its
        ' first argument.
        If index < 0 Then
            DirectCast(handler, VB6TransitionPrepareEventHandler).Invoke(param0, param1, param2)
        Else
            DirectCast(handler, ArrayEventHandler).Invoke(index, param0, param1, param2)
        End If
        ' Only the ByRef values are copied back, because the tag is passed ByVal.
        args(0) = param0
        args(1) = param1
    End Sub

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef transitionType As ActiveTransition.Constants_TransitionType, ByRef duration As Integer, ByVal tagVariant As Object)

    Public Sub EventHandler(ByRef transitionType As ActiveTransition.Constants_TransitionType, ByRef duration As Integer, ByVal tagVariant As Object)
        Dim params() As Object = {transitionType, duration, tagVariant}
        Interceptor.DispatchEvent(params)
        ' Reads back values that the dispatched handler may have replaced.
        transitionType = CType(params(0), ActiveTransition.Constants_TransitionType)
        duration = CInt(params(1))
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef transitionType As ActiveTransition.Constants_TransitionType, ByRef duration As Integer, ByVal tagVariant As Object)
        Dim params() As Object = {transitionType, duration, tagVariant}
        VB6Utils.DispatchEvent(sender, eventName, params)
        ' Copies back the values a handler changed, which is how Raise returns them through its
        ' ByRef parameters.
        transitionType = CType(params(0), ActiveTransition.Constants_TransitionType)
        duration = CInt(params(1))
    End Sub
End Class
