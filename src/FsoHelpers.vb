Imports System.IO


' helper functions that store internal data used by other FSO functions.
' These functions are not intended to be called by user code directly
Friend Class FsoHelpers

    Public Shared Function ContainsWildcards(ByVal source As String, _
        ByRef sourceFolder As String, ByRef wildcards As String) As Boolean

        ' Only '*' and '?' count as wildcards. When none are present, both ByRef arguments are
        ' left unchanged.
        Dim result As Boolean = source.Contains("*") OrElse source.Contains("?")
        If Not result Then Return False

        ' if true, init other two parameters
        ExtractPathAndFileName(source, sourceFolder, wildcards)
        Return True
    End Function


    Public Shared Sub DeleteFile(ByVal filePath As String, ByVal force As Boolean)
        If force Then
            ' paranoic variant when RO attribute must not be checked: clear it, then delete
            File.SetAttributes(filePath, FileAttributes.Normal)
            File.Delete(filePath)
        Else
            ' we must check for read-only attribute
            Dim attr As IO.FileAttributes = My.Computer.FileSystem.GetFileInfo(filePath).Attributes
            If (attr And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                ' Error 70 (Permission denied) matches the behavior of the old FSO DeleteFile for
                ' read-only files.
                Err.Raise(70)
            Else
                My.Computer.FileSystem.DeleteFile(filePath)
            End If
        End If
    End Sub

    Public Shared Sub DeleteFolder(ByVal folderPath As String, ByVal force As Boolean)
        If force Then
            My.Computer.FileSystem.DeleteDirectory(folderPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Else
            ' this ruins the call if any embedded file is readonly
            Try
                ' Every failure, not only a read-only file, is reported as error 70.
                My.Computer.FileSystem.DeleteDirectory(folderPath, FileIO.DeleteDirectoryOption.DeleteAllContents)

            Catch
                Err.Raise(70)

            End Try
        End If
    End Sub

    ' file name can be empty
    Public Shared Sub ExtractPathAndFileName(ByVal source As String, _
        ByRef path As String, ByRef fileName As String)
        Dim pos As Integer = source.LastIndexOfAny({"\"c, IO.Path.DirectorySeparatorChar})
        ' The path keeps its trailing separator. With no separator, pos is -1, so the path is ""
        ' and the file name is the whole source. For example, "C:\dir\" yields the file name "".
        path = source.Substring(0, pos + 1)
        fileName = source.Substring(pos + 1)
    End Sub

    ' convert from equivalent .NET attributes
    Public Shared Function FromNetFileAttributes(ByVal value As FileAttributes) As Scripting.FileAttribute
        ' Flags other than the six below, such as Temporary or Encrypted, are dropped.
        Dim result As Scripting.FileAttribute = Scripting.FileAttribute.Normal
        If (value And FileAttributes.Archive) = FileAttributes.Archive Then result = result Or Scripting.FileAttribute.Archive
        If (value And FileAttributes.Compressed) = FileAttributes.Compressed Then result = result Or Scripting.FileAttribute.Compressed
        If (value And FileAttributes.Directory) = FileAttributes.Directory Then result = result Or Scripting.FileAttribute.Directory
        If (value And FileAttributes.Hidden) = FileAttributes.Hidden Then result = result Or Scripting.FileAttribute.Hidden
        If (value And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then result = result Or Scripting.FileAttribute.ReadOnly
        If (value And FileAttributes.System) = FileAttributes.System Then result = result Or Scripting.FileAttribute.System
        Return result
    End Function

    ' find the description associated with a given path
    Public Shared Function GetFileDescription(ByVal path As String) As String
        ' extension includes the leading point
        Dim extension As String = System.IO.Path.GetExtension(path)
        ' Both registry keys are opened read-only and closed in Finally blocks.
        Dim key1 As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey(extension, False)
        Dim result As String

        ' you may get Nothing if the file is unregistered, for example
        If key1 IsNot Nothing Then
            Try
                ' the type name is in the default value of the key named for the extension
                Dim typeName As String = key1.GetValue("", "").ToString()
                If typeName.Length > 0 Then
                    ' the type name can be found under HKEY_CLASSES_ROOT\typename\
                    Dim key2 As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey(typeName, False)
                    If key2 IsNot Nothing Then
                        Try
                            ' get the description
                            result = key2.GetValue("", "").ToString()

                        Finally
                            key2.Close()

                        End Try
                    End If
                End If

            Finally
                key1.Close()

            End Try
        End If
        ' Returns "" when the extension or its type name is unregistered, or when either default
        ' value is empty.
        If result Is Nothing Then result = ""
        Return result
    End Function

    ' replacement for Directory.Size
    Public Shared Function GetFolderSize(ByVal path As String) As Long
        Dim result As Long

        Dim di As New System.IO.DirectoryInfo(path)
        ' add the size of all the files in this directory
        For Each fi As FileInfo In di.GetFiles()
            ' Sizes are in bytes, and an empty folder totals 0. An unreadable subfolder throws and
            ' aborts the whole sum.
            result += fi.Length
        Next
        ' recur
        For Each dir As DirectoryInfo In di.GetDirectories()
            ' The recursion depth equals the folder nesting depth.
            result += GetFolderSize(dir.FullName)
        Next

        Return result
    End Function

    ' avoid "Directory does not exist" strings in Cassini web server
    Public Shared Function IsFolder(ByVal path As String) As Boolean
        ' Only one trailing backslash is removed before the lookup.
        If path.EndsWith("\") Then path = path.Substring(0, path.Length - 1)

        ' Attributes is -1 for a path that does not exist, so a missing path returns False instead
        ' of throwing.
        Return My.Computer.FileSystem.GetFileInfo(path).Attributes <> (-1) AndAlso _
            (My.Computer.FileSystem.GetFileInfo(path).Attributes And FileAttributes.Directory) = FileAttributes.Directory
    End Function

    ' convert to equivalent .NET attributes
    Public Shared Function ToNetFileAttributes(ByVal value As Scripting.FileAttribute) As FileAttributes
        ' Starting from Normal means the result always carries the Normal flag alongside any
        ' mapped flags, for example ReadOnly Or Normal.
        Dim result As FileAttributes = FileAttributes.Normal
        If (value And Scripting.FileAttribute.Archive) = Scripting.FileAttribute.Archive Then result = result Or IO.FileAttributes.Archive
        If (value And Scripting.FileAttribute.Compressed) = Scripting.FileAttribute.Compressed Then result = result Or IO.FileAttributes.Compressed
        If (value And Scripting.FileAttribute.Directory) = Scripting.FileAttribute.Directory Then result = result Or IO.FileAttributes.Directory
        If (value And Scripting.FileAttribute.Hidden) = Scripting.FileAttribute.Hidden Then result = result Or IO.FileAttributes.Hidden
        If (value And Scripting.FileAttribute.ReadOnly) = Scripting.FileAttribute.ReadOnly Then result = result Or IO.FileAttributes.ReadOnly
        If (value And Scripting.FileAttribute.System) = Scripting.FileAttribute.System Then result = result Or IO.FileAttributes.System
        Return result
    End Function
End Class
