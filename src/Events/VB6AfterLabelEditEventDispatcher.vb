' Relays the after-label-edit event, which carries a Short cancel flag and the edited string.
' Dispatch unpacks the argument array and invokes the handler. EventHandler and Raise pack their
' ByRef arguments into an array, send it through Interceptor or VB6Utils, and read both values
' back afterward.
Namespace Events

Public Class VB6AfterLabelEditEventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByRef cancel As Short, ByRef newString As String)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        Dim cancel As Short = CType(args(0), Short)
        Dim newString As String = CType(args(1), String)

        ' A negative index means a single control. Zero or more selects the control-array
        ' delegate, which also receives the index.
        If index < 0 Then
            CType(handler, VB6AfterLabelEditEventHandler).Invoke(cancel, newString)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, cancel, newString)
        End If

        ' Writing both locals back into args is what lets EventHandler and Raise return the
        ' handler's changes to their ByRef callers.
        args(0) = cancel
        args(1) = newString
    End Sub

    Public Sub EventHandler(ByRef cancel As Short, ByRef newString As String)
        Dim args() As Object = New Object() {cancel, newString}
        Interceptor.DispatchEvent(args)
        cancel = CType(args(0), Short)
        newString = CType(args(1), String)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByRef cancel As Short, ByRef newString As String)
        Dim args() As Object = New Object() {cancel, newString}
        VB6Utils.DispatchEvent(sender, eventName, args)
        cancel = CType(args(0), Short)
        newString = CType(args(1), String)
    End Sub
End Class
End Namespace
