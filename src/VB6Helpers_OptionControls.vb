Partial Public Class VB6Helpers

#Region " Option Controls "

#Region " Conversion "

#Region " FromOleColor "

    Public Shared Function FromOleColor(ByVal value As Integer) As System.Drawing.Color
      Return VB6Support.FromOleColor6(value)
    End Function

    Public Shared Function FromOleColor(ByVal value As Object) As System.Drawing.Color
      ' Object overload for late-bound values; Integer arguments bind to the typed overload above.
      Return VB6Support.FromOleColor6(value)
    End Function

    ''' <summary>
    ''' Converts an OLE color to a <see cref="T:System.Drawing.Color"/>.
    ''' </summary>
    ''' <param name="value">An <see cref="T:System.UInt32"/> containing an OLE color to convert.</param>
    ''' <returns>A <see cref="T:System.Drawing.Color"/> value.</returns>
    ''' <remarks>
    ''' Converts a Visual Basic 6.0 OLE_COLOR value to a .NET <see cref="T:System.Drawing.Color"/> value.
    ''' </remarks>
    ''' <seealso cref="ToOleColor(System.Drawing.Color)"/>
    Public Shared Function FromOleColor(ByVal value As UInt32) As System.Drawing.Color
      ' BitConverter reinterprets the four bytes instead of converting the value, so &HFFFFFFFFUI
      ' becomes -1 rather than raising OverflowException.
      Return FromOleColor(BitConverter.ToInt32(BitConverter.GetBytes(value), 0))
    End Function

#End Region

#Region " ToOleColor "

    Public Shared Function ToOleColor(ByVal value As System.Drawing.Color) As Integer
      Return VB6Support.ToOleColor6(value)
    End Function

    Public Shared Function ToOleColor(ByVal value As Object) As Integer
      Return VB6Support.ToOleColor6(value)
    End Function

#End Region

#End Region

#End Region

  End Class
