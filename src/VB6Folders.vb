''' <summary>
''' Loads the immediate subfolders of one path as VB6Folder objects keyed by folder name,
''' case-insensitively; Add creates a new subfolder on disk and registers it here.
''' </summary>
<VB6Object("Scripting.Folders", DefaultMember:="Item")>
Public Class VB6Folders
    Inherits VB6CaseInsensitiveReadOnlyCollection(Of VB6Folder)

    ''' <summary>
    ''' Kept so Add can build each new folder's full path under the same parent.
    ''' </summary>
    Private _folderPath As String
    Friend Sub New(ByVal path As String)
        _folderPath = path

        For Each folder As String In IO.Directory.GetDirectories(path)
            Dim folderName As String = IO.Path.GetFileName(folder)
            MyBase.Add(folderName, New VB6Folder(folder))
        Next folder
    End Sub

    Public Function Add(ByVal folderName As String) As VB6Folder
        Dim dirPath As String = IO.Path.Combine(_folderPath, folderName)
        ' Raises error 58 when the folder exists, so a duplicate name is neither created nor added
        ' twice.
        If IO.Directory.Exists(dirPath) Then Err.Raise(58)

        IO.Directory.CreateDirectory(dirPath)

        Dim newFolder As New VB6Folder(dirPath)
        MyBase.Add(folderName, newFolder)
        Return newFolder
    End Function

    ''' <summary>
    ''' Converts an instance into a VB6Variant.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6Folders) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    ''' <summary>
    ''' Converts a VB6Variant into an instance.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Folders
        Return VB6Variant.ConvertToType(Of VB6Folders)(var)
    End Operator

End Class
