Imports System
Imports System.Diagnostics.CodeAnalysis
Imports System.Runtime.InteropServices.Marshal
''' <summary>
''' Represents the base class for MTS methods.
''' </summary>
Public Class VB6MtsMethods

    ''' <summary>
    ''' Returns a <see cref="VB6ObjectContext"/> object used to access MTS context.
    ''' </summary>
    Public Shared Function GetObjectContext() As VB6ObjectContext
        ' get the current object context; this usually representes the MTS context
        Try
            ' Any exception during construction is swallowed. Callers outside a context get
            ' Nothing instead of an error.
            Return New VB6ObjectContext
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Unlike the parameterless overload, this one lets construction and lookup errors reach the
    ''' caller.
    ''' </summary>
    Public Shared Function GetObjectContext(ByVal name As String) As Object
        Dim ctx As New VB6ObjectContext
        Return ctx.Item(name)
    End Function

    ''' <summary>
    ''' This method is not supported. 
    ''' </summary>
    <Obsolete("O método RecycleSurrogate não é suportado."), VB6Annotation(WarningID:=VB6WarningID.IMTxAS_RecycleSurrogate)> _
    Public Shared Sub RecycleSurrogate(ByVal lReasonCode As Integer)
        ' Reports the call as unsupported through VB6Errors, and the reason code is ignored.
        VB6Errors.UnsupportedMember("O método RecycleSurrogate não é suportado.")
    End Sub

    ''' <summary>
    ''' This method is not supported, and always returns its argument.
    ''' </summary>
    <Obsolete("O método SafeRef não é suportado e sempre retorna o próprio argumento."), VB6Annotation(WarningID:=VB6WarningID.IMTxAS_SafeRef)> _
    Public Shared Function SafeRef(ByVal vRefIn As Object) As Object
        ' The same reference is returned unchanged.
        Return vRefIn
    End Function

End Class
