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

Friend Module TestHelpers

    ''' <summary>Runs body and returns the classic error number it raised (0 when none).</summary>
    Function ErrNumber(ByVal body As Action) As Integer
        Try
            body()
        Catch ex As Exception
            Return Err.Number
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Places the controls on a VB6Form the way designer code does (BeginInit, Add, EndInit),
    ''' shows it inside a message loop and runs the body.
    ''' </summary>
    Sub OnForm(ByVal body As Action(Of VB6Form), ByVal ParamArray controls As Control())
        OnForm(Size.Empty, body, controls)
    End Sub

    Sub OnForm(ByVal size As Size, ByVal body As Action(Of VB6Form), ByVal ParamArray controls As Control())
        RunInMessageLoop(
            Sub()
                Using form As New VB6Form
                    If Not size.IsEmpty Then CType(form, Form).Size = size
                    For Each c In controls.OfType(Of ComponentModel.ISupportInitialize)()
                        c.BeginInit()
                    Next
                    form.Controls.AddRange(controls)
                    For Each c In controls.OfType(Of ComponentModel.ISupportInitialize)()
                        c.EndInit()
                    Next
                    form.Show()
                    body(form)
                    form.Close()
                End Using
            End Sub)
    End Sub

    ''' <summary>
    ''' Runs an X tool (xdotool: a person's keyboard; wmctrl: the window manager) with a time limit.
    ''' xdotool's search walks the window tree and stops with BadWindow when a window goes away
    ''' meanwhile (a program's start-up form does): a search is then run again.
    ''' </summary>
    Function RunX(ByVal tool As String, ByVal arguments As String) As String
        Dim info As New ProcessStartInfo("timeout", "20 " & tool & " " & arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        For attempt As Integer = 1 To 5
            Using p As Process = Process.Start(info)
                Dim errors = p.StandardError.ReadToEndAsync()
                Dim output As String = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                If p.ExitCode = 0 OrElse attempt = 5 OrElse Not arguments.StartsWith("search") OrElse Not errors.Result.Contains("BadWindow") Then
                    Assert.Equal(0, p.ExitCode)
                    Return output.Trim()
                End If
            End Using
        Next
        Return Nothing
    End Function

    ''' <summary>Starts examples/Example (built with the tests) under mono with the given command line.</summary>
    Function StartExample(ByVal arguments As String) As Process
        Dim exe As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "examples", "Example", "bin", "Debug", "net48", "Example.exe"))
        Return Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & arguments) With {.UseShellExecute = False})
    End Function

    ''' <summary>The jobs that CUPS holds or has done for the test printer (see .ci/run).</summary>
    Function CupsJobs() As Integer
        Using p As Process = Process.Start(New ProcessStartInfo("lpstat", "-W all -o VBLibraryTest") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim lines = p.StandardOutput.ReadToEnd().Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            p.WaitForExit()
            Return lines.Length
        End Using
    End Function

End Module

''' <summary>A ported program's project class: PrintForm finds the program's printer through it.</summary>
Friend Class VB6Project
    Public Shared ReadOnly Property Printer6 As VB6Printer
        Get
            Return VB6Helpers.Printer
        End Get
    End Property
End Class
