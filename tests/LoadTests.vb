Public Class LoadTests

    <Fact>
    Public Sub LibraryLoadsUnderMono()
        Dim attr As New VB6NameAttribute("Text1")
        Assert.Equal("VBLibrary", attr.GetType().Assembly.GetName().Name)
    End Sub

End Class
