Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
'''     Allows subclassing an actual VB6 form without using SetWindowLong API directly
'''     Leaving the form intact rather than using CallWindowProc
'''     Subclasser passes control to the Form
''' </summary>
Public Class VB6WindowSubclasser
    Inherits NativeWindow
    Implements IDisposable
    Dim _disposedValue As Boolean 'to detect redundant calls
    Private ReadOnly _processMessage As VB6WindowsSubclassWndProc

    'Call constructor with form handle and ProcessMessage buildDelegate (WndProcCallback Function) to process messages
    Sub New(ByVal hWnd As Integer, ByVal processMessage As VB6WindowsSubclassWndProc)
        ' Checked before AssignHandle, so a missing callback throws without ever hooking the
        ' window.
        If processMessage Is Nothing Then
            Throw New ArgumentException("Callback delegate can't be Nothing")
        End If
        ' The callback is stored before AssignHandle because hooking the window starts routing its
        ' messages to WndProc, which calls the callback.
        _processMessage = processMessage
        Me.AssignHandle(New IntPtr(hWnd))
    End Sub


    ''' <summary>
    '''     Call the VB6 default window proc (form class default implementation).
    ''' </summary>
    Public Function CallWindowProc(ByVal hWnd As Integer, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        'Callwindowproc to pass control back to the form (Old VB6 method)
        Dim tempMessage = Message.Create(New IntPtr(hWnd), msg, New IntPtr(wParam), New IntPtr(lParam))
        ' DefWndProc hands the message to the procedure the window had before AssignHandle, not to
        ' WndProc, so the callback is not re-entered.
        MyBase.DefWndProc(tempMessage)
        Return tempMessage.Result.ToInt32()
    End Function

    ''' <summary>
    '''     Public method, explicit_call to dispose.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Later Dispose calls do nothing, so the handle is released only once.
        If Not _disposedValue Then
            'Reclaim assigned handle
            Me.ReleaseHandle()
            _disposedValue = True
            GC.SuppressFinalize(Me)
        End If
    End Sub
    ''' <summary>
    '''     Forward each window message to the callback
    ''' </summary>
    ''' <param name="m">The window message</param>
    Protected Overrides Sub WndProc(ByRef m As Message)
        'Pass control back to the form of the same class
        Dim resultFrmProcessMsg As Integer = _processMessage(m.HWnd.ToInt32, m.Msg, m.WParam.ToInt32, m.LParam.ToInt32)
        'Return result to the form
        m.Result = New IntPtr(resultFrmProcessMsg)
    End Sub
End Class
