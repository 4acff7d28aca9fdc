' Relays a before-navigate event with a dispatch object, five ByRef navigation values and a
' Boolean cancel flag. All three entry points use one seven-slot array in a fixed order. Dispatch
' invokes the single or control-array handler and copies slots 1 through 6 back, and EventHandler
' and Raise restore those same slots into their ByRef parameters.
Namespace Events

Public Class VB6BeforeNavigate2EventDispatcher
    Inherits VB6EventDispatcherBase

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal pDisp As Object, ByRef url As Object, ByRef flags As Object, ByRef targetFrameName As Object, ByRef postData As Object, ByRef headers As Object, ByRef cancel As Boolean)

    Public Overrides Sub Dispatch(ByVal handler As [Delegate], ByVal index As Short, ByVal ParamArray args() As Object)
        ' pDisp is passed ByVal, so slot 0 is never written back.
        Dim pDisp As Object = args(0)
        Dim url As Object = args(1)
        Dim flags As Object = args(2)
        Dim targetFrameName As Object = args(3)
        Dim postData As Object = args(4)
        Dim headers As Object = args(5)
        ' Slot 6 must hold a value that converts to Boolean. The other slots pass through as plain
        ' objects.
        Dim cancel As Boolean = CType(args(6), Boolean)

        If index < 0 Then
            CType(handler, VB6BeforeNavigate2EventHandler).Invoke(pDisp, url, flags, targetFrameName, postData, headers, cancel)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, pDisp, url, flags, targetFrameName, postData, headers, cancel)
        End If

        ' Only the ByRef values are written back, each to the same slot it was read from.
        args(1) = url
        args(2) = flags
        args(3) = targetFrameName
        args(4) = postData
        args(5) = headers
        args(6) = cancel
    End Sub

    Public Sub EventHandler(ByVal pDisp As Object, ByRef url As Object, ByRef flags As Object, ByRef targetFrameName As Object, ByRef postData As Object, ByRef headers As Object, ByRef cancel As Boolean)
        Dim args() As Object = New Object() {pDisp, url, flags, targetFrameName, postData, headers, cancel}
        Interceptor.DispatchEvent(args)
        ' The slot order must match the array built above. Shifting one slot would hand a caller
        ' another parameter's value.
        url = args(1)
        flags = args(2)
        targetFrameName = args(3)
        postData = args(4)
        headers = args(5)
        cancel = CType(args(6), Boolean)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal pDisp As Object, ByRef url As Object, ByRef flags As Object, ByRef targetFrameName As Object, ByRef postData As Object, ByRef headers As Object, ByRef cancel As Boolean)
        Dim args() As Object = New Object() {pDisp, url, flags, targetFrameName, postData, headers, cancel}
        VB6Utils.DispatchEvent(sender, eventName, args)
        url = args(1)
        flags = args(2)
        targetFrameName = args(3)
        postData = args(4)
        headers = args(5)
        cancel = CType(args(6), Boolean)
    End Sub
End Class
End Namespace
