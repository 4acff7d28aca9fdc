Imports System.Runtime.InteropServices
Imports System.IO
Imports VBLibrary.Scripting

''' <summary>
''' The attribute names Path as the default member, the same value ToString returns.
''' </summary>
<VB6Object("Scripting.File", DefaultMember:="Path")>
Public Class VB6File
    ''' <summary>
    ''' This is the only state. Delete sets it to Nothing and Move replaces it, so each member reads
    ''' the file's current identity through this field after calling EnsureFileIsValid.
    ''' </summary>
    Dim _fileInfo As FileInfo

    Friend Sub New(path As String)
        ' FileInfo does not require the file to exist, so a missing file only surfaces when a
        ' member reads from disk.
        _fileInfo = New FileInfo(path)
    End Sub
    Public Sub Copy(destination As String,
                    Optional ByVal overWriteFiles As Boolean = True)
        EnsureFileIsValid()
        Dim fso As New VB6FileSystemObject
        ' The object keeps pointing at the source after a copy.
        fso.CopyFile(Path, destination, overWriteFiles)
    End Sub

    Public Sub Delete(Optional ByVal force As Boolean = False)
        EnsureFileIsValid()
        Dim fso As New VB6FileSystemObject
        fso.DeleteFile(_fileInfo.FullName, force)
        ' Clearing the reference makes every later member, including Path and ToString, raise
        ' error 53 through EnsureFileIsValid.
        _fileInfo = Nothing
    End Sub

    ''' <summary>
    ''' Only the cleared reference is checked, not whether the file still exists on disk. A file
    ''' removed by other means fails later, inside the FileInfo or helper call.
    ''' </summary>
    Private Sub EnsureFileIsValid()
        If _fileInfo Is Nothing Then Err.Raise(53)
    End Sub

    Public Sub Move(destination As String)
        EnsureFileIsValid()
        Dim fso As New VB6FileSystemObject
        ' The move happens first, so the folder test below sees the destination as it is after the
        ' move.
        fso.MoveFile(_fileInfo.FullName, destination)

        ' When the destination is a folder, the file keeps its name inside it. For example, moving
        ' C:\a\x.txt to C:\b gives C:\b\x.txt. _fileInfo.Name is read before the field is
        ' replaced, so it is still the original name.
        If FsoHelpers.IsFolder(destination) Then
            destination = System.IO.Path.Combine(destination,
                    _fileInfo.Name)
        End If
        _fileInfo = New FileInfo(destination)
    End Sub
    Public Shared Widening Operator CType(obj As VB6File) _
    As VB6Variant

        ' Both conversions delegate to the generic VB6Variant helpers, so wrapping and unwrapping
        ' follow whatever rules those helpers apply to this type.
        Return VB6Variant.ConvertFromType(Of VB6File)(obj)
    End Operator

    Public Shared Widening Operator CType(var As VB6Variant) _
    As VB6File
        Return VB6Variant.ConvertToType(Of VB6File)(var)
    End Operator

    ''' <summary>
    ''' With no arguments the file opens for reading with the TriState.False format. The new stream
    ''' is handed to the caller, and this object keeps no reference to it.
    ''' </summary>
    Public Function OpenAsTextStream(
        Optional ByVal ioMode As IOMode = IOMode.ForReading,
        Optional ByVal format As Microsoft.VisualBasic.TriState = Microsoft.VisualBasic.TriState.False) _
     As VB6TextStream
        EnsureFileIsValid()
        Dim tStream As New VB6TextStream
        tStream.OpenAsTextStream(_fileInfo.FullName, ioMode, format)
        Return tStream
    End Function
    Public Overrides Function ToString() As String
        Return Path
    End Function

    Public Property Attributes As Scripting.FileAttribute
        Get
            EnsureFileIsValid()
            ' .NET attribute flags are translated back into Scripting flags, mirroring the setter.
            Return FsoHelpers.FromNetFileAttributes(_fileInfo.Attributes)
        End Get
        Set(value As Scripting.FileAttribute)
            EnsureFileIsValid()
            ' Scripting attribute flags are mapped to .NET ones before being written to the file.
            _fileInfo.Attributes = FsoHelpers.ToNetFileAttributes(value)
        End Set
    End Property


    ''' <summary>
    ''' FileInfo caches file data on first access, so these dates can reflect the state at that time
    ''' rather than the current state.
    ''' </summary>
    Public ReadOnly Property DateCreated As Date
        Get
            EnsureFileIsValid()
            Return _fileInfo.CreationTime
        End Get
    End Property

    Public ReadOnly Property DateLastAccessed As Date
        Get
            EnsureFileIsValid()
            Return _fileInfo.LastAccessTime
        End Get
    End Property

    Public ReadOnly Property DateLastModified As Date
        Get
            EnsureFileIsValid()
            Return _fileInfo.LastWriteTime
        End Get
    End Property

    Public ReadOnly Property Drive As VB6Drive
        Get
            EnsureFileIsValid()
            ' The drive is the root of the full path, for example C:\ for C:\a\x.txt.
            Return New VB6Drive(System.IO.Path.GetPathRoot(
                _fileInfo.FullName))
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            EnsureFileIsValid()
            Return _fileInfo.Name
        End Get
    End Property

    Public ReadOnly Property ParentFolder As VB6Folder
        Get
            EnsureFileIsValid()
            ' The parent is built from the directory part of the full path, not read from a stored
            ' folder object.
            Return New VB6Folder(_fileInfo.DirectoryName)
        End Get
    End Property

    Public ReadOnly Property Path As String
        Get
            EnsureFileIsValid()
            Return _fileInfo.FullName
        End Get
    End Property

    Public ReadOnly Property ShortName As String
        Get
            EnsureFileIsValid()
            Dim sName As String = ""
            ' The name is cut from the short path so it is the short form, not _fileInfo.Name.
            Dim sPath As String = ShortPath
            Dim sFolder As String = ""
            FsoHelpers.ExtractPathAndFileName(sPath,
                                              sFolder, sName)
            Return sName
        End Get
    End Property

    Public ReadOnly Property ShortPath As String
        Get
            EnsureFileIsValid()
            ' The short form comes from APIWrappers.GetShortFileName applied to the full path.
            Return APIWrappers.GetShortFileName(_fileInfo.FullName)
        End Get
    End Property

    ''' <summary>
    ''' Long is 64-bit here, so FileInfo.Length fits without truncation.
    ''' </summary>
    Public ReadOnly Property Size As Long
        Get
            EnsureFileIsValid()
            Return _fileInfo.Length
        End Get
    End Property

    Public ReadOnly Property [Type] As String
        Get
            EnsureFileIsValid()
            ' The type text is whatever FsoHelpers.GetFileDescription returns for the full path.
            Return FsoHelpers.GetFileDescription(_fileInfo.FullName)
        End Get
    End Property
End Class
