Imports System.IO

Public Class ExampleTests

    ''' <summary>Runs an X tool (xdotool: a person's keyboard; wmctrl: the window manager) with a time limit.</summary>
    Friend Shared Function RunX(ByVal tool As String, ByVal arguments As String) As String
        Dim info As New ProcessStartInfo("timeout", "20 " & tool & " " & arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
            Return output.Trim()
        End Using
    End Function

    ''' <summary>
    ''' The example starts through InitializeFormChaining6 (the hidden start-up form runs Main
    ''' again), shows its form, adds a typed text to the list, and ends when the form is closed.
    ''' </summary>
    <Fact>
    Public Sub ExampleStartsShowsItsFormAndEndsWhenTheFormIsClosed()
        Dim exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "examples", "Example", "bin", "Debug", "net48", "Example.exe"))
        Using example As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False})
            Try
                Dim window As String = RunX("xdotool", "search --sync --onlyvisible --name ""VBLibrary example""").Split(ControlChars.Lf)(0)
                RunX("xdotool", "windowactivate --sync " & window & " type apple")
                RunX("xdotool", "key --window " & window & " Tab Return")
                ' The close box: the window manager asks the form to close.
                RunX("wmctrl", "-i -c " & window)
                Assert.True(example.WaitForExit(20000), "the example did not end when its form was closed")
                Assert.Equal(0, example.ExitCode)
            Finally
                If Not example.HasExited Then example.Kill()
            End Try
        End Using
    End Sub

End Class
