Partial Public Class VB6Helpers

#Region " Error methods "

#Region " Err / Erl "

    Public Shared ReadOnly Property Err() As ErrObject
      Get
        Return Information.Err()
      End Get
    End Property

    Public Shared ReadOnly Property Erl() As Integer
      Get
        Return Information.Erl()
      End Get
    End Property

#End Region

#Region " RestoreLastError "

    <ThreadStatic()>
    Private Shared LastErrorSource As String

    ''' <summary>
    ''' Restores the last VB6 Err object properties thrown.
    ''' </summary>
    Private Shared Sub RestoreLastError()
      ' Err is rebuilt from the thread-static fields, not from LastException.
      Err.Number = LastErrorNumber
      Err.Description = LastErrorDescription
      Err.Source = LastErrorSource
    End Sub

#End Region

#Region " SetError "

    ''' <summary>
    ''' Sets the error object properties, setting an exception as the last thrown.
    ''' </summary>
    Public Shared Sub SetError(ByVal ex As Exception)
      LastException = ex
      ' On Error Resume Next turns the Throw below into an Err assignment and carries on at the
      ' next line. Mono's runtime then rebuilds Err from the exception's type alone, so what Err
      ' already held for this same exception (Err.Raise, a Catch) is put back. Its description
      ' is the exception's message only when Err's number came from this exception too.
      Dim same As Boolean = Err.GetException() Is ex AndAlso Err.Description = ex.Message
      Dim number As Integer = Err.Number, description As String = Err.Description, source As String = Err.Source
      On Error Resume Next
      Throw ex

      If same Then Err.Number = number : Err.Description = description : Err.Source = source
      LastErrorNumber = Err.Number
      LastErrorDescription = Err.Description
      LastErrorSource = Err.Source
    End Sub

#End Region

#Region " SetErrorResumeNext "

    ''' <summary>
    ''' Sets the error object properties if On Error Resume Next, or throws an exception if the sentence "On Error GoTo
    ''' 0" has been executed in the current function.
    ''' </summary>
    Public Shared Sub SetErrorResumeNext(ByVal ex As Exception)
      SetError(ex)

      ' The error is recorded first, so the fields are set even when it is rethrown.
      If Not OnErrorResumeNext Then
        Throw ex
      End If
    End Sub

#End Region

#Region " IsError "

    Public Shared Function IsError(ByVal value As Object) As Boolean
      Return VB6Methods.IsError6(value)
    End Function

    Public Shared Function CVErr(ByVal errNumber As Integer) As Object
      Return VB6Methods.CVErr6(errNumber)
    End Function

    Public Shared Function GetReturnLabel(ByVal returnStack As Stack(Of Integer)) As Integer
      ' An empty stack is reported as VB6 error number 3 through VB6Error.GetException, rather
      ' than the InvalidOperationException Stack.Pop would throw.
      If returnStack.Count = 0 Then
        Throw VB6Error.GetException(3)
      End If
      Return returnStack.Pop()
    End Function

#End Region

#Region " ErrorToString "

    Public Shared Function ErrorToString(Optional ByVal expression As Integer = 0) As String
      Return Conversion.ErrorToString(expression)
    End Function

#End Region

#End Region

  End Class
