Partial Public Class VB6Helpers

#Region " File System Object "

#Region " FixNullString "

    ''' <summary>
    ''' Does its own Nothing check, unlike the other members here, which all hand on to VB6Support;
    ''' an argument declared as String binds to the String overload instead, so it never reaches
    ''' this logic.
    ''' </summary>
    Public Shared Function FixNullString(ByVal value As Object) As String
      ' Any object becomes its ToString() text and Nothing becomes ""; DBNull also gives "".
      If value Is Nothing Then
        ' Swapping in "" lets the single ToString call below cover both cases.
        value = ""
      End If
      Return value.ToString()
    End Function

    ''' <summary>
    ''' How this overload treats Nothing is set by FixNullString6, not by the check above.
    ''' </summary>
    Public Shared Function FixNullString(ByVal value As String) As String
      Return VB6Support.FixNullString6(value)
    End Function

    Public Shared Function FixNullString0(ByVal value As Object) As String
      Return VB6Support.FixNullString0(value)
    End Function

    Public Shared Function FixNullString0(ByVal value As String) As String
      Return VB6Support.FixNullString0(value)
    End Function

    Public Shared Function FixNullStringArray(ByVal array As String()) As String()
      Return VB6Support.FixNullStringArray6(array)
    End Function

    Public Shared Function FixNullValue(ByVal value As Object) As Object
      Return VB6Support.FixNullValue6(value)
    End Function

#End Region

#End Region

  End Class
