' Attaches a NativeWindow to an existing window handle so that every message first raises
' CallBackProc and then goes to default processing. The message is passed ByRef, so subscribers
' can change it before the base procedure sees it. Dispose releases the handle once.
Imports System
Imports System.Windows.Forms

Public Class WindowSubclasser
    Inherits NativeWindow
    Implements IDisposable

    Public Event CallBackProc(ByRef m As Message)

    Public Sub New(ByVal handle As IntPtr)
        MyBase.New()
        ' AssignHandle starts routing the window's messages through WndProc below.
        Me.AssignHandle(handle)
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Overloads Sub Dispose(disposing As Boolean)

        If Not Me._disposedValue Then

            ' ReleaseHandle detaches from the window, and the flag set below makes later Dispose
            ' calls do nothing.
            MyBase.ReleaseHandle()

        End If
        Me._disposedValue = True

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Subscribers run before MyBase.WndProc, so the base procedure sees any change they made
        ' to m.
        RaiseEvent CallBackProc(m)
        MyBase.WndProc(m)
    End Sub

    Private _disposedValue As Boolean

End Class
