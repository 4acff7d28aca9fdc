''' <summary>
''' The constant sets of the scripting runtime (file system objects and Dictionary).
''' </summary>
Public Class Scripting

    <VB6Object("Scripting.CompareMethod")>
    Public Enum CompareMethod
        BinaryCompare = 0
        TextCompare = 1
        DatabaseCompare = 2
    End Enum

    <VB6Object("Scripting.IOMode")>
    Public Enum IOMode
        ForReading = 1
        ForWriting = 2
        ForAppending = 8
    End Enum

    ''' <summary>
    ''' Bit flags with the same numbers as System.IO.FileAttributes, except Normal, which is 0 here.
    ''' </summary>
    <VB6Object("Scripting.FileAttribute")>
    Public Enum FileAttribute
        Normal = 0
        [ReadOnly] = 1
        Hidden = 2
        System = 4
        Volume = 8
        Directory = 16
        Archive = 32
        [Alias] = 1024
        Compressed = 2048
    End Enum

    <VB6Object("Scripting.DriveTypeConst")>
    Public Enum DriveTypeConst
        UnknownType = 0
        Removable = 1
        Fixed = 2
        Remote = 3
        CDRom = 4
        RamDisk = 5
    End Enum

    <VB6Object("Scripting.SpecialFolderConst")>
    Public Enum SpecialFolderConst
        WindowsFolder = 0
        SystemFolder = 1
        TemporaryFolder = 2
    End Enum

    <VB6Object("Scripting.StandardStreamTypes")>
    Public Enum StandardStreamTypes
        StdIn = 0
        StdOut = 1
        StdErr = 2
    End Enum

End Class
