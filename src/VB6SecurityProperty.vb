Imports System.EnterpriseServices

''' <summary>
''' Exposes a parte de segurança de COM + Service e permite que uma função de segurança programática mais fácil de usar.
''' </summary>
<VB6Object("COMSVCSLib.SecurityProperty")>
Public Class VB6SecurityProperty

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Result Returns the account name the direct caller.
    ''' </summary>
    Public Function GetDirectCallerName() As String
        ' SecurityCallContext.CurrentCall exists only inside a COM+ call with role-based
        ' security. Outside one, this call throws. DirectCaller is the account that made the
        ' immediate call.
        Return SecurityCallContext.CurrentCall.DirectCaller.AccountName
    End Function

    ''' <summary>
    ''' [OBSOLETO] Retorna o mesmo valor do método 'GetDirectCallerName ()'.
    ''' </summary>
    <Obsolete("O método GetDirectCreatorName não é suportado e sempre retorna o mesmo valor do método GetDirectCallerName."), VB6Annotation(WarningID:=VB6WarningID.SecurityProperty_GetDirectCreatorName)>
    Public Function GetDirectCreatorName() As String
        ' Creator and caller are treated as the same account here. Any change to
        ' GetDirectCallerName applies to both.
        Return GetDirectCallerName()
    End Function

    ''' <summary>
    ''' Result Returns the name of the original caller account.
    ''' </summary>
    Public Function GetOriginalCallerName() As String
        ' OriginalCaller is the first account in the call chain. DirectCaller is only the
        ' immediate one, so the two differ when calls pass through intermediate components.
        Return SecurityCallContext.CurrentCall.OriginalCaller.AccountName
    End Function

    ''' <summary>
    ''' [OBSOLETO] Retorna o mesmo valor do método 'GetOriginalCallerName ()'.
    ''' </summary>
    <Obsolete("O método GetOriginalCreatorName não é suportado e sempre retorna o mesmo valor do método GetOriginalCallerName."), VB6Annotation(WarningID:=VB6WarningID.SecurityProperty_GetOriginalCreatorName)>
    Public Function GetOriginalCreatorName() As String
        ' This returns exactly what GetOriginalCallerName returns, with the same COM+ context
        ' requirement.
        Return GetOriginalCallerName()
    End Function

    ''' <summary>
    ''' Converts the <see cref="VB6SecurityProperty"/> object to a <see cref="VB6Variant"/>.
    ''' </summary>
    Public Shared Widening Operator CType(obj As VB6SecurityProperty) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SecurityProperty)(obj)
    End Operator

    ''' <summary>
    ''' Converts the <see cref="VB6Variant"/> to a <see cref="VB6SecurityProperty"/> object.
    ''' </summary>
    Public Shared Widening Operator CType(var As VB6Variant) As VB6SecurityProperty
        Return VB6Variant.ConvertToType(Of VB6SecurityProperty)(var)
    End Operator

End Class
