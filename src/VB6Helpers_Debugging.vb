Partial Public Class VB6Helpers

#Region " Method "

#Region " DebugPrint "

    ''' <summary>
    ''' Prints a string or expression
    ''' </summary>
    Public Shared Sub DebugPrint(ByVal ParamArray args As Object())
      ' Writes the args with no line break at the end; DebugPrintLine below appends one.
      VB6Methods.DebugPrint6(args)
    End Sub

#End Region

#Region " DebugPrintLine "

    ''' <summary>
    ''' Prints a string or expression and append a line-feed.
    ''' </summary>
    Public Shared Sub DebugPrintLine(ByVal ParamArray args As Object())
      VB6Methods.DebugPrintLine6(args)
    End Sub

#End Region

#End Region

  End Class
