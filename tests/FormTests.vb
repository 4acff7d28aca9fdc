''' <summary>
''' Runs a VB6Form holding a text box and a command button inside RunInMessageLoop, shows it, and
''' checks that a text and an accelerator caption set before Show read back unchanged afterwards.
''' </summary>
Public Class FormTests

    <Fact>
    Public Sub FormWithTextBoxAndButtonRunsUnderMono()
        RunInMessageLoop(
            Sub()
                Using form As New VB6Form
                    Dim text1 As New VB6TextBox
                    Dim command1 As New VB6CommandButton
                    form.Controls.Add(text1)
                    form.Controls.Add(command1)
                    text1.Text = "hello"
                    command1.Caption = "&OK"
                    form.Show()
                    Assert.Equal("hello", text1.Text)
                    Assert.Equal("&OK", command1.Caption)
                    form.Close()
                End Using
            End Sub)
    End Sub

End Class
