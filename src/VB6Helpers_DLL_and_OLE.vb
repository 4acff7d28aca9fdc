Partial Public Class VB6Helpers

#Region " DLL and OLE "

#Region " LoadPicture "

    ''' <summary>
    ''' Loads a picture into a Form, PictureBox, or Image control.
    ''' </summary>
    ''' <param name="filename">Required. String expression that specifies a file name. (Graphic formats
    ''' recognized depend on the system and formats supported by the Microsoft Windows Picture Manager.</param>
    ''' <param name="size">Optional. See Transparency in Windows Forms.</param>
    ''' <param name="colorDepth">Optional. See Transparency in Windows Forms.</param>
    ''' <param name="x">Optional. See Transparency in Windows Forms.</param>
    ''' <param name="y">Optional. See Transparency in Windows Forms.</param>
    ''' <returns>Returns a Picture.</returns>
    ''' <remarks>
    ''' Equivalent to Image.FromFile in System.Drawing.
    ''' See Transparency in Windows Forms and Common Properties and Methods and Control Array Sample for a discussion of picture size, colorDepth, x, y.
    ''' </remarks>
    Public Shared Function LoadPicture(
            Optional ByVal filename As Object = Nothing,
            Optional ByVal size As Object = Nothing,
            Optional ByVal colorDepth As Object = Nothing,
            Optional ByVal x As Object = Nothing,
            Optional ByVal y As Object = Nothing) As Drawing.Image
      ' Every argument is an optional Object, so omitted ones arrive as Nothing and LoadPicture6
      ' decides what that means.
      Return VB6Methods.LoadPicture6(filename, size, colorDepth, x, y)
    End Function

    Public Shared Sub SavePicture(ByVal img As Drawing.Image, ByVal filename As Object)
      ' Object overload for late-bound file names; a String binds to the overload below.
      VB6Methods.SavePicture6(img, filename)
    End Sub

    Public Shared Sub SavePicture(ByVal img As Drawing.Image, ByVal filename As String)
      VB6Methods.SavePicture6(img, filename)
    End Sub

#End Region

#Region " Picture conversions "

    Public Shared Function BitmapToIcon(ByVal image As Object) As Drawing.Icon
      Return VB6Support.BitmapToIcon6(image)
    End Function

    Public Shared Function IconToBitmap(ByVal image As Object) As Drawing.Bitmap
      Return VB6Support.IconToBitmap6(image)
    End Function

    Public Shared Function FromStdPicture(ByVal pict As Object) As Drawing.Image
      ' pict is Object because StdPicture is a COM type.
      Return VB6Support.FromStdPicture6(pict)
    End Function

    Public Shared Function ToStdPicture(ByVal icon As Drawing.Icon) As Object
      Return VB6Support.ToStdPicture6(icon)
    End Function

    Public Shared Function ToStdPicture(ByVal image As Drawing.Image) As Object
      Return VB6Support.ToStdPicture6(image)
    End Function

    Public Shared Function ToStdPicture(ByVal image As Object) As Object
      Return VB6Support.ToStdPicture6(image)
    End Function

    Public Shared Function ToStdPicture(ByVal cursor As System.Windows.Forms.Cursor) As Object
      Return VB6Support.ToStdPicture6(cursor)
    End Function

    Public Shared Function GetPictureHandle(ByVal image As Object) As Integer
      ' The handle is returned as a 32-bit Integer.
      Return VB6Support.GetPictureHandle6(image)
    End Function

    Public Shared Function GetPictureType(ByVal image As Drawing.Image) As VBRUN.PictureTypeConstants
      ' Returns the VBRUN picture type; the Object overload below covers late-bound values.
      Return VB6Support.GetPictureType6(image)
    End Function

    Public Shared Function GetPictureType(ByVal image As Object) As VBRUN.PictureTypeConstants
      Return VB6Support.GetPictureType6(image)
    End Function

#End Region

#End Region

  End Class
