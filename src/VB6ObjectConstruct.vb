''' <summary>
''' Holds the COM+ construction string exactly as passed, including Nothing.
''' </summary>
Public Class VB6ObjectConstruct

	Private _constructString As String

	''' <summary>
	''' Create the object and configure using the string.
	''' </summary>
	Public Sub New(ByVal constructString As String)
		' Stored without validation; ConstructString returns this same value.
		_constructString = constructString
	End Sub

	''' <summary>
	''' Gets a string used to initialize the object.
	''' </summary>
	''' <remarks>
	''' The COM+ construction string may also be read from
	''' the arguments passed to the Construct method.
	''' </remarks>
	<Obsolete("Você pode acessar a string de construção COM+ diretamente dos argumentos passados para o método Construct."), VB6Annotation(WarningID:=VB6WarningID.ObjectConstruct_ConstructString)> _
	Public ReadOnly Property ConstructString() As String
		Get
			Return _constructString
		End Get
	End Property
End Class
