Partial Public Class VB6Helpers

#Region " Methods "

#Region " InitializeFormChaining "

    ''' <summary>
    ''' Initializes the form chain.
    ''' </summary>
    ''' <returns>True if first run, or false if nested run.</returns>
    Public Shared Function InitializeFormChaining(ByVal ParamArray arguments() As String) As Boolean
      ' True on the first run and False for a nested run, as InitializeFormChaining6 reports.
      Return VB6SpecialMethods.InitializeFormChaining6(
              arguments)
    End Function

#End Region

#End Region

  End Class
