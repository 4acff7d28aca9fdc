Imports System.Runtime.ExceptionServices

' Windows Forms state is per thread and per process: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A ported program runs inside a message loop; this runs a test's body inside one, on a hidden
''' host form, and rethrows what the body threw.
''' </summary>
Friend Module TestSupport

    Sub RunInMessageLoop(ByVal body As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Using host As New Form With {.ShowInTaskbar = False, .StartPosition = FormStartPosition.Manual, .Location = New Point(-2000, -2000)}
            ' Posted, so that the body runs once the loop is running (Application.MessageLoop True).
            AddHandler host.Shown,
                Sub() host.BeginInvoke(
                    Sub()
                        Try
                            body()
                        Catch ex As Exception
                            failure = ExceptionDispatchInfo.Capture(ex)
                        Finally
                            host.Close()
                        End Try
                    End Sub)
            Application.Run(host)
        End Using
        If failure IsNot Nothing Then failure.Throw()
    End Sub

End Module
