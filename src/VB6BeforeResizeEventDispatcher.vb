' Routes BeforeResize events that carry a control and resize options. EventHandler packs both
' values for the interceptor, and Raise packs them for a named event on a component. Dispatch
' unpacks the two-element array and calls the handler with the signature that matches the index.
Imports VBLibrary.Events
Imports VBLibrary.VB6Utils
Public Class VB6BeforeResizeEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal control As Object, ByVal resizeOptions As VB6SSResizeOptions)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)

        ' The args order must match what EventHandler and Raise build: the control first, then the
        ' options.
        Dim control As Object = (CObj(args(0)))
        Dim resizeOptions As VBLibrary.VB6SSResizeOptions = (CType(args(1), VBLibrary.VB6SSResizeOptions))

        ' A negative index means a single control, so the plain delegate is used. Otherwise the
        ' handler must be an ArrayEventHandler, and a delegate of the wrong type makes the cast
        ' throw InvalidCastException.
        If index < 0 Then
            CType(handler, VB6BeforeResizeEventHandler).Invoke(control, resizeOptions)
        Else
            CType(handler, VB6BeforeResizeEventDispatcher.ArrayEventHandler).Invoke(index, control, resizeOptions)
        End If

    End Sub

    Public Sub EventHandler(ByVal control As Object, ByVal resizeOptions As VB6SSResizeOptions)

        Interceptor.DispatchEvent(New Object() {control, resizeOptions})

    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal control As Object, ByVal resizeOptions As VB6SSResizeOptions)

        VBLibrary.VB6Utils.DispatchEvent(sender, eventName, New Object() {control, resizeOptions})

    End Sub

End Class
