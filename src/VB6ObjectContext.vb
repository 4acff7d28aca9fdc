' Exposes the COM+ context of the current call in VB6 ObjectContext form. Each commit, abort,
' role, transaction and security query and each named-property lookup is forwarded to
' System.EnterpriseServices.ContextUtil, which acts on the calling code's context. Nothing is
' cached: ContextInfo and Security build a new wrapper on each read, and Count is fixed at zero.
Imports System.EnterpriseServices

<VB6Object("COMSVCSLib.ObjectContext", DefaultMember:="Item", TypeLibrary:="COMSVCSLib")> _
Public Class VB6ObjectContext

	#Region "Methods"

	Public Sub New()
		' Reading the context throws outside COM+, so GetObjectContext returns Nothing there.
		Dim id As Guid = ContextUtil.ContextId
	End Sub

	Public Function CreateInstance(progID As String) As Object
		' Creation goes through VB6Methods.CreateObject6 with an empty second argument, not
		' through the COM+ context.
		Return VB6Methods.CreateObject6(progID, "")
	End Function

	''' <summary>
	''' DisableCommit and EnableCommit only set the consistency vote; SetAbort and SetComplete also
	''' mark the object done.
	''' </summary>
	Public Sub DisableCommit()
		ContextUtil.DisableCommit()
	End Sub

	Public Sub EnableCommit()
		ContextUtil.EnableCommit()
	End Sub

	Public Function IsCallerInRole(role As String) As Boolean
		Return ContextUtil.IsCallerInRole(role)
	End Function

	Public Function IsInTransaction() As Boolean
		Return ContextUtil.IsInTransaction
	End Function

	Public Function IsSecurityEnabled() As Boolean
		Return ContextUtil.IsSecurityEnabled
	End Function

	Public Shared Widening Operator CType(obj As VB6ObjectContext) As VB6Variant
		Return VB6Variant.ConvertFromType(obj)
	End Operator

	Public Shared Widening Operator CType(var As VB6Variant) As VB6ObjectContext
		Return VB6Variant.ConvertToType(Of VB6ObjectContext)(var)
	End Operator

	Public Sub SetAbort()
		ContextUtil.SetAbort()
	End Sub

	Public Sub SetComplete()
		ContextUtil.SetComplete()
	End Sub

	#End Region

	#Region "Properties"

	Public ReadOnly Property ContextInfo() As VB6ContextInfo
		Get
			Return New VB6ContextInfo()
		End Get
	End Property

	<Obsolete("A propriedade Count não é suportada e sempre retorna zero."), VB6Annotation(WarningID:=VB6WarningID.ObjectContext_Count)> _
	Public ReadOnly Property Count() As Integer
		Get
			Return 0
		End Get
	End Property

	Default Public ReadOnly Property Item(name As String) As Object
		Get
			Return ContextUtil.GetNamedProperty(name)
		End Get
	End Property

	Public ReadOnly Property Security() As VB6SecurityProperty
		Get
			Return New VB6SecurityProperty()
		End Get
	End Property

	#End Region

End Class
