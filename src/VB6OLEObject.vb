''' <summary>
''' Provides inert versions of the RichTextLib OLEObject and OLEObjects types. Every property
''' returns a fixed empty string, zero or empty array. Setters and DoVerb discard their input. The
''' collection's Add, Item and Remove neither read nor change the inherited list. Both classes
''' convert to and from VB6Variant through VB6Variant.ConvertFromType and ConvertToType.
''' </summary>
<VB6Object("RichTextLib.OLEObject")> _
Public Class VB6OLEObject
	Public Sub New()
	End Sub

	Public ReadOnly Property [Class]() As String
		Get
			Return ""
		End Get
	End Property

	Public Property DisplayType() As RichTextLib.DisplayTypeConstants
		Get
			' The setter below ignores its value, so this getter always reports rtfDisplayContent.
			Return RichTextLib.DisplayTypeConstants.rtfDisplayContent
		End Get
		Set(value As RichTextLib.DisplayTypeConstants)
		End Set
	End Property

	Public Sub DoVerb(Optional verb As Object = "")
	End Sub

	Public Function FetchVerbs() As Int32
		Return 0
	End Function

	Public ReadOnly Property Index() As Int32
		Get
			Return 0
		End Get
	End Property

	Public Property Key() As String
		Get
			Return ""
		End Get
		Set(value As String)
		End Set
	End Property

	Public ReadOnly Property ObjectVerbFlags() As Object
		Get
			' Each read allocates a new empty array, so callers never share one instance.
			Return New Object() {}
		End Get
	End Property

	Public ReadOnly Property ObjectVerbs() As Object
		Get
			Return New String() {}
		End Get
	End Property

	Public ReadOnly Property ObjectVerbsCount() As Int32
		Get
			Return 0
		End Get
	End Property

	Public Shared Widening Operator CType(obj As VB6OLEObject) As VB6Variant
		Return VB6Variant.ConvertFromType(obj)
	End Operator

	Public Shared Widening Operator CType(var As VB6Variant) As VB6OLEObject
		Return VB6Variant.ConvertToType(Of VB6OLEObject)(var)
	End Operator

End Class

<VB6Object("RichTextLib.OLEObjects", DefaultMember:="Item")> _
Public Class VB6OLEObjects

	Inherits List(Of VB6OLEObject)

	Public Function Add(Optional Index As Int32 = -1, Optional Key As String = "", Optional source As Object = Nothing, Optional objclass As String = "") As VB6OLEObject
		Return Nothing
	End Function
	''' <summary>
	''' Shadows hides every inherited Item overload, including List's integer indexer, so default
	''' indexing through this type always uses the key form, which returns Nothing.
	''' </summary>
	Public Shadows Default ReadOnly Property Item(key As String) As VB6OLEObject
		Get
			Return Nothing
		End Get
	End Property
	Public Sub Remove(item As String)
	End Sub
	Public Shared Widening Operator CType(obj As VB6OLEObjects) As VB6Variant
		Return VB6Variant.ConvertFromType(obj)
	End Operator

	Public Shared Widening Operator CType(var As VB6Variant) As VB6OLEObjects
		Return VB6Variant.ConvertToType(Of VB6OLEObjects)(var)
	End Operator
End Class
