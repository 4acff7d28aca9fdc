#If Not NO_VB6FRAMEWORK Then
Imports System.EnterpriseServices

<VB6Object("COMSVCSLib.ContextInfo")>
Public Class VB6ContextInfo
    ''' <summary> Retrieves the activity ID of an object's current COM+ activity. </summary>
    Public Function GetActivityId() As String
        ' ContextUtil reads the current COM+ context. Outside such a context, this call and the
        ' other ContextUtil calls below throw COMException.
        Return ContextUtil.ActivityId.ToString
    End Function

    ''' <summary> Obtém o ID do contexto atual </summary>
    Public Function GetContextId() As String
        Return ContextUtil.ContextId.ToString
    End Function

    ''' <summary> Obtém o objeto de transação do contexto atual </summary>
    ''' <remarks>Em projetos reais não compensa adaptar esse método. Favor reescrever todo o código que o usa</remarks>
    <VB6Annotation(WarningID:=VB6WarningID.ContextInfo_GetTransaction), Obsolete("O método GetTransaction não é suportado e sempre retorna Nothing.")>
    Public Function GetTransaction() As Object
        ' Always Nothing, so callers must not dereference the result.
        Return Nothing
    End Function

    ''' <summary>Obtém o identificador de transação - TxId GUID - do contexto atual.</summary>
    Public Function GetTransactionId() As String
        ' The Guid is returned in its default string form of 32 hex digits grouped by hyphens, 36
        ' characters in all.
        Return ContextUtil.TransactionId.ToString
    End Function

    ''' <summary> Verifica se o objeto corrente está dentro de uma transação </summary>
    Public Function IsInTransaction() As Boolean
        Return ContextUtil.IsInTransaction
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6ContextInfo) As VB6Variant
        ' These two conversions let the object be stored in a VB6Variant and read back from one.
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ContextInfo
        Return VB6Variant.ConvertToType(Of VB6ContextInfo)(var)
    End Operator
End Class
#End If
