''' <summary>
''' Adapts two socket-control events, error and send progress, to a shared dispatch scheme built on
''' VB6EventDispatcherBase. Each class packs the event arguments into an Object array in a fixed
''' slot order. The array is built either in its EventHandler, which passes it to
''' Interceptor.DispatchEvent, or in the shared Raise, which passes it to VB6Utils.DispatchEvent.
''' Dispatch unpacks those same slots to invoke a typed handler. For the error event, Description
''' and CancelDisplay are ByRef, so their slots are copied back after dispatch.
''' </summary>
Public Class VB6WinsockErrorEventDispatcher
    Inherits Events.VB6EventDispatcherBase

    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
        ' Slots 0 to 6 follow the order used in EventHandler and Raise; each Object is converted
        ' implicitly to the local's type.
        Dim Number As Short = args(0)
        Dim Description As String = args(1)
        Dim Scode As Integer = args(2)
        Dim Source As String = args(3)
        Dim HelpFile As String = args(4)
        Dim HelpContext As Integer = args(5)
        Dim CancelDisplay As Boolean = args(6)
        ' A negative index picks the single-control delegate; an index of zero or more picks
        ' ArrayEventHandler, which takes the index first.
        If index < 0 Then
            CType(handler, VB6WinsockErrorEventHandler).Invoke(Number, Description, Scode, Source, HelpFile, HelpContext, CancelDisplay)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, Number, Description, Scode, Source, HelpFile, HelpContext, CancelDisplay)
        End If
        ' Storing the two ByRef results back into args lets EventHandler and Raise read them from
        ' slots 1 and 6.
        args(1) = Description
        args(6) = CancelDisplay
    End Sub

    Public Sub EventHandler(ByVal Number As Short, ByRef Description As String, ByVal Scode As Integer, ByVal Source As String, ByVal HelpFile As String, ByVal HelpContext As Integer, ByRef CancelDisplay As Boolean)
        Dim args() As Object = New Object() {Number, Description, Scode, Source, HelpFile, HelpContext, CancelDisplay}
        Interceptor.DispatchEvent(args)
        Description = args(1)
        CancelDisplay = args(6)
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal Number As Short, ByRef Description As String, ByVal Scode As Integer, ByVal Source As String, ByVal HelpFile As String, ByVal HelpContext As Integer, ByRef CancelDisplay As Boolean)
        Dim args() As Object = New Object() {Number, Description, Scode, Source, HelpFile, HelpContext, CancelDisplay}
        VB6Utils.DispatchEvent(sender, eventName, args)
        Description = args(1)
        CancelDisplay = args(6)
    End Sub

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal Number As Short, ByRef Description As String, ByVal Scode As Integer, ByVal Source As String, ByVal HelpFile As String, ByVal HelpContext As Integer, ByRef CancelDisplay As Boolean)
End Class

Public Class VB6WinsockSendProgressEventDispatcher
    Inherits Events.VB6EventDispatcherBase

    ''' <summary>
    ''' Both arguments are ByVal, so unlike the error dispatcher nothing is copied back from args.
    ''' </summary>
    Public Overrides Sub Dispatch(ByVal handler As System.Delegate, ByVal index As Short, ByVal ParamArray args() As Object)
        Dim bytesSent As Integer = args(0)
        Dim bytesRemaining As Integer = args(1)
        If index < 0 Then
            CType(handler, VB6WinsockSendProgressEventHandler).Invoke(bytesSent, bytesRemaining)
        Else
            CType(handler, ArrayEventHandler).Invoke(index, bytesSent, bytesRemaining)
        End If
    End Sub

    Public Sub EventHandler(ByVal bytesSent As Integer, ByVal bytesRemaining As Integer)
        Interceptor.DispatchEvent(New Object() {bytesSent, bytesRemaining})
    End Sub

    Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal bytesSent As Integer, ByVal bytesRemaining As Integer)
        VB6Utils.DispatchEvent(sender, eventName, New Object() {bytesSent, bytesRemaining})
    End Sub

    Public Delegate Sub ArrayEventHandler(ByRef index As Short, ByVal bytesSent As Integer, ByVal bytesRemaining As Integer)
End Class
