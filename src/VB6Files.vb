''' <summary>
''' Wraps the files directly inside one folder as VB6File objects, keyed by file name in a
''' case-insensitive read-only collection.
''' </summary>
<VB6Object("Scripting.Files", DefaultMember:="Item")>
Public Class VB6Files
    Inherits VB6CaseInsensitiveReadOnlyCollection(Of VB6File)

    Friend Sub New(ByVal path As String)
        For Each file As String In IO.Directory.GetFiles(path)
            Dim fileName As String = IO.Path.GetFileName(file)
            MyBase.Add(fileName, New VB6File(file))
        Next file
    End Sub

End Class
