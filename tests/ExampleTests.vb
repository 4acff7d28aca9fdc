Imports System.IO

Public Class ExampleTests

    ''' <summary>
    ''' The example starts through InitializeFormChaining6 (the hidden start-up form runs Main
    ''' again), shows its form, adds a typed text to the list, and ends when the form is closed.
    ''' </summary>
    <Fact>
    Public Sub ExampleStartsShowsItsFormAndEndsWhenTheFormIsClosed()
        Using example As Process = StartExample("")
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
