' Runs caller-supplied statements so that a thrown exception does not stop the caller, in the
' manner of On Error Resume Next. Each statement gets its own Try block, and a caught exception
' goes to SetErrorResumeNext. That call records the exception in the thread-static LastException,
' LastErrorNumber, LastErrorDescription and LastErrorSource fields, and it rethrows when
' OnErrorResumeNext is False for this thread. The Sub overloads end with RestoreLastError, which
' copies the recorded number, description and source back into Err. The Function overloads instead
' return a stand-by value in place of the failed result.
Partial Public Class VB6Helpers

#Region " Methods "

    ''' <summary>
    ''' A delegate for IgnoreError.
    ''' </summary>
    Public Delegate Sub IgnoreErrorDelegate()

    ''' <summary>
    ''' Calls the specified method handling any generated exception.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2208")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1040", Justification:="Specific exception type purposedly not used")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1006:DoNotNestGenericTypesInMemberSignatures")>
    Public Shared Sub IgnoreError(ByVal statement As IgnoreErrorDelegate)
      ' An exception from statement is recorded rather than thrown unless OnErrorResumeNext is
      ' False. In that case SetErrorResumeNext rethrows it and RestoreLastError below is never
      ' reached.
      Try
        statement()

      Catch ex As Exception
        SetErrorResumeNext(ex)
      End Try
      ' Puts the thread's recorded error back into Err. When statement succeeded, the fields still
      ' hold whatever an earlier SetError stored, or the empty values ClearError left.
      RestoreLastError()
    End Sub

    ''' <summary>
    ''' Calls the specified methods handling any generated exception.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2208")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1040", Justification:="Specific exception type purposedly not used")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1006:DoNotNestGenericTypesInMemberSignatures")>
    Public Shared Sub IgnoreError(ByVal statement1 As IgnoreErrorDelegate, ByVal statement2 As IgnoreErrorDelegate)
      ' Try Statement 1
      Try
        ' Each statement sits in its own Try, so a failure here is recorded and statement2 still
        ' runs, as the next line would under Resume Next.
        statement1()

      Catch ex As Exception
        SetErrorResumeNext(ex)
      End Try

      ' Try Statement 2
      Try
        statement2()

      Catch ex As Exception
        ' A second failure overwrites what the first one recorded, so Err ends up describing the
        ' last statement that failed.
        SetErrorResumeNext(ex)
      End Try
      RestoreLastError()
    End Sub

    ''' <summary>
    ''' Calls the specified method handling any generated exception.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2208")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1040", Justification:="Specific exception type purposedly not used")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1006:DoNotNestGenericTypesInMemberSignatures")>
    Public Shared Sub IgnoreError(ByVal statement1 As IgnoreErrorDelegate, ByVal statement2 As IgnoreErrorDelegate, ByVal statement3 As IgnoreErrorDelegate)
      ' Try Statement 1
      Try
        statement1()
      Catch ex As Exception
        SetErrorResumeNext(ex)
      End Try

      ' Try Statement 2
      Try
        statement2()
      Catch ex As Exception
        SetErrorResumeNext(ex)
      End Try

      ' Try Statement 3
      Try
        statement3()
      Catch ex As Exception
        SetErrorResumeNext(ex)
      End Try
      RestoreLastError()
    End Sub

    ''' <summary>
    ''' Calls the specified methods handling any generated exception.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2208")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1040", Justification:="Specific exception type purposedly not used")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1006:DoNotNestGenericTypesInMemberSignatures")>
    Public Shared Sub IgnoreError(ByVal statement1 As IgnoreErrorDelegate, ByVal statement2 As IgnoreErrorDelegate, ByVal statement3 As IgnoreErrorDelegate, ByVal statement4 As IgnoreErrorDelegate, ByVal ParamArray statements As IgnoreErrorDelegate())
      ' Try Statement 1
      Try
        statement1()
      Catch ex As Exception
        SetErrorResumeNext(ex)
      End Try

      ' Try Statement 2
      Try
        statement2()
      Catch ex As Exception
        SetErrorResumeNext(ex)
      End Try

      ' Try Statement 3
      Try
        statement3()
      Catch ex As Exception
        SetErrorResumeNext(ex)
      End Try

      ' Try Statement 4
      Try
        statement4()
      Catch ex As Exception
        SetErrorResumeNext(ex)
      End Try

      ' Statements optional
      For Each statement As IgnoreErrorDelegate In statements
        ' The ParamArray holds the fifth and later statements. When none are supplied it is an
        ' empty array and this body never runs.
        Try
          statement()
        Catch ex As Exception
          SetErrorResumeNext(ex)
        End Try
      Next
      RestoreLastError()
    End Sub


#Region " Function, Types and supporting methods "

    ''' <summary>
    ''' Signature for statements passed to IgnoreErrorBool; [Boolean] is the bracketed keyword and
    ''' names the same System.Boolean type.
    ''' </summary>
    Public Delegate Function IgnoreErrorBoolDelegate() As [Boolean]

    ''' <summary>
    ''' Calls the specified boolean-valued method handling any generated exception.
    ''' </summary>
    ''' <returns>Returns true if an exception was thrown, and false otherwise.</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1040", Justification:="Specific exception type purposedly not used")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1006:DoNotNestGenericTypesInMemberSignatures")>
    Public Shared Function IgnoreErrorBool(ByVal statement As IgnoreErrorBoolDelegate) As [Boolean]
      Try
        ' The statement's own result is returned unchanged when it completes. RestoreLastError is
        ' not called on either path of this function.
        Return statement()

      Catch ex As Exception
        SetErrorResumeNext(ex)
        ' Reached only when OnErrorResumeNext is True, since SetErrorResumeNext rethrows
        ' otherwise. True then stands for the failure, so a statement that returns True and one
        ' that throws look the same to the caller.
        Return True
      End Try
    End Function

    ''' <summary>
    ''' A delegate for IgnoreErrorExpr.
    ''' </summary>
    Public Delegate Function IgnoreErrorExprDelegate() As Object

    ''' <summary>
    ''' Safely evaluates an expression returning the default value(T) if it fails.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1040", Justification:="Specific exception type purposedly not used")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1006:DoNotNestGenericTypesInMemberSignatures")>
    Public Shared Function IgnoreErrorExpr(Of T)(ByVal statement As IgnoreErrorExprDelegate) As T
      Try
        ' The DirectCast sits inside the Try, so a result that is not a T raises
        ' InvalidCastException. That case is handled like a failure of the expression itself and
        ' returns Nothing, the default of T.
        Return DirectCast(statement(), T)

      Catch ex As Exception
        SetErrorResumeNext(ex)
        Return Nothing
      End Try
    End Function

    ''' <summary>
    ''' Safely evaluates an expression returning the specified value if it fails.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1040", Justification:="Specific exception type purposedly not used")>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1006:DoNotNestGenericTypesInMemberSignatures")>
    Public Shared Function IgnoreErrorExpr(Of T)(ByVal statement As IgnoreErrorExprDelegate, ByVal defaultValue As T) As T
      Try
        ' Same as the overload above, except that a failing expression, or a result that isn't a
        ' T, yields the caller's defaultValue.
        Return DirectCast(statement(), T)

      Catch ex As Exception
        SetErrorResumeNext(ex)
        Return defaultValue
      End Try
    End Function

#End Region

#End Region

  End Class
