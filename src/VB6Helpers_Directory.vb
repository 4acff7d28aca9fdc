' Wraps the directory commands: changing directory or drive, creating and removing. Each passes
' its path unchanged to the matching VB6FileMethods routine and adds no checks of its own.
Partial Public Class VB6Helpers

#Region " Directory methods "

#Region " ChDir "

    Public Shared Sub ChDir(ByVal path As String)
      VB6FileMethods.ChDir6(path)
    End Sub

#End Region

#Region " ChDrive "

    Public Shared Sub ChDrive(ByVal path As String)
      VB6FileMethods.ChDrive6(path)
    End Sub

#End Region

#Region " MkDir "

    Public Shared Sub MkDir(ByVal path As String)
      VB6FileMethods.MkDir6(path)
    End Sub

#End Region

#Region " RmDir "

    Public Shared Sub RmDir(ByVal path As String)
      VB6FileMethods.RmDir6(path)
    End Sub

#End Region

#End Region

  End Class
