''' <summary>
''' Starts the way a ported program starts: the first call to InitializeFormChaining6 runs Main
''' again inside the library's hidden start-up form and returns True once the last form closes.
''' </summary>
Module Program

    Sub Main(ByVal args As String())
        If VB6SpecialMethods.InitializeFormChaining6(args) Then Return
        ' A command line is first shown in a message box.
        If args.Length > 0 Then MsgBox(String.Join(" ", args))
        Dim form As New MainForm
        form.Show()
    End Sub

End Module
