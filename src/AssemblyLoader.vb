' Loads assemblies by name, bytes, path or embedded resource, and remembers per thread the file
' each one came from so GetLocation can report it even when the runtime has no path. Path-based
' loaders record the path through SetLocation. When s_noLocks is set, they read the file into
' memory and reuse any assembly already mapped to that path. Most loaders swallow failures and
' return Nothing unless throwIfError is True.
Imports System.IO
Imports System.Reflection
Imports System.Collections.Generic

Public Class AssemblyLoader
    ''' <summary>
    ''' Prefers the path recorded by SetLocation on this thread, and otherwise falls back to
    ''' Assembly.Location, which is empty for assemblies loaded from a byte array.
    ''' </summary>
    Public Shared Function GetLocation(asm As Assembly) As String
        Dim fileName As String = Nothing
        If AssemblyInfos.TryGetValue(asm, fileName) Then
            Return fileName
        Else
            Return asm.Location
        End If
    End Function
    ''' <summary>
    ''' Loads the file and records its location as a side effect, so a True result leaves the
    ''' assembly loaded.
    ''' </summary>
    Public Shared Function IsValidAssembly(fileName As String) As Boolean
        Return LoadAsBytes(fileName) IsNot Nothing
    End Function
    Public Shared Function Load(asmName As AssemblyName, Optional throwIfError As Boolean = False) As Assembly
        Try

            Return Assembly.Load(asmName)
        Catch
            If throwIfError Then
                Throw
            End If
            Return Nothing
        End Try
    End Function
    Public Shared Function Load(fullName As String, Optional throwIfError As Boolean = False) As Assembly

        Try

            Return Assembly.Load(fullName)
        Catch
            If throwIfError Then
                Throw
            End If
            Return Nothing
        End Try

    End Function


    Public Shared Function Load(bytes As Byte(), Optional throwIfError As Boolean = False) As Assembly
        Try
            Return Assembly.Load(bytes)
        Catch
            If throwIfError Then
                Throw
            End If
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Despite returning an Assembly, any failure (including a missing file) yields Nothing rather
    ''' than an exception; loading from bytes means the file is not held open after the read.
    ''' </summary>
    Public Shared Function LoadAsBytes(fileName As String) As Assembly
        Try
            If Not File.Exists(fileName) Then Return Nothing
            Dim asm = Assembly.Load(File.ReadAllBytes(fileName))
            SetLocation(asm, fileName)
            Return asm
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Scans this thread's map so the same path is not loaded twice as separate byte-loaded
    ''' assemblies; how paths are compared is left to EqualStrings.
    ''' </summary>
    Private Shared Function LoadAssemblyFile(fileName As String) As Assembly
        For Each kvp In AssemblyInfos
            If EqualStrings(kvp.Value, fileName) Then
                Return kvp.Key
            End If
        Next
        Return Assembly.Load(File.ReadAllBytes(fileName))
    End Function
    Public Shared Function LoadFile(fileName As String, Optional throwIfError As Boolean = False, Optional useLoadFrom As Boolean = False) As Assembly
        Dim asm As Assembly = Nothing
        Try
            If s_noLocks Then
                asm = LoadAssemblyFile(fileName)
            Else
                ' LoadFrom is used only when the caller asks for it and DebugHelpers.UseLoadFrom
                ' also agrees; otherwise LoadFile loads exactly the given path.
                If useLoadFrom AndAlso DebugHelpers.UseLoadFrom() Then
                    asm = Assembly.LoadFrom(fileName)
                Else
                    asm = Assembly.LoadFile(fileName)
                End If
            End If
            SetLocation(asm, fileName)
        Catch
            If throwIfError Then
                Throw
            End If
        End Try
        Return asm
    End Function
    Public Shared Function LoadFrom(fileName As String, Optional throwIfError As Boolean = False) As Assembly
        Dim asm As Assembly = Nothing
        Try
            If s_noLocks Then
                asm = LoadAssemblyFile(fileName)
            Else
                asm = Assembly.LoadFrom(fileName)
            End If
            SetLocation(asm, fileName)
        Catch ex As Exception
            DebugHelpers.Trace(2, "Exception while loading assembly '{0}': {1}", fileName, ex.Message)
            If throwIfError Then
                Throw
            End If
        End Try
        Return asm
    End Function
    ''' <summary>
    ''' Unlike the other loaders this has no catch, so a missing resource or a bad image throws to
    ''' the caller; the resource length must fit in an Integer.
    ''' </summary>
    Public Shared Function LoadFromManifestResources(resAsm As Assembly, resName As String) As Assembly
        Using reader As New BinaryReader(resAsm.GetManifestResourceStream(resName))
            Dim bytes = New Byte(CInt(reader.BaseStream.Length) - 1) {}
            reader.Read(bytes, 0, bytes.Length)
            Return Assembly.Load(bytes)
        End Using
    End Function
    'Keep mapping between assembly and its location
    Public Shared Sub SetLocation(asm As Assembly, fileName As String)
        ' The first path recorded for an assembly wins; a later, different path is not stored and
        ' only reaches the conditional debugger break.
        If Not AssemblyInfos.ContainsKey(asm) Then
            AssemblyInfos.Add(asm, fileName)
        ElseIf Not EqualStrings(AssemblyInfos(asm), fileName) Then
            If ConditionalBreak(1) Then
                Debugger.Break()
            End If
        End If
    End Sub


    ''' <summary>
    ''' ThreadStatic gives each thread its own map, so a location recorded on one thread is unknown
    ''' to GetLocation on another.
    ''' </summary>
    <ThreadStatic> Private Shared t_assemblyInfos As Dictionary(Of Assembly, String)   'same assembly could be in different threads
    Private Shared s_noLocks As Boolean = DebugHelpers.AssemblyNoLock
    Private Shared ReadOnly Property AssemblyInfos As Dictionary(Of Assembly, String)
        Get
            ' Created lazily because an initializer on a ThreadStatic field would run only for the
            ' first thread.
            If t_assemblyInfos Is Nothing Then
                t_assemblyInfos = New Dictionary(Of Assembly, String)
            End If
            Return t_assemblyInfos
        End Get
    End Property
End Class
