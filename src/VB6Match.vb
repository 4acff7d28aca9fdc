Imports System.Text.RegularExpressions

<VB6Object("VBScript_RegExp_55.Match", DefaultMember:="Value")> Public Class VB6Match
	Private _firstIndex As Integer
	Private _length As Integer
	Private _subMatches As Object
	Private _value As String

	Friend Sub New(ByVal index As Integer, ByVal len As Integer, ByVal matches As Object, ByVal val As String)
		_firstIndex = index
		_length = len
		_subMatches = matches
		_value = val
	End Sub

#Region "GENERATED CODE: DO NOT EDIT"
	Public Shared Widening Operator CType(ByVal obj As VB6Match) As VB6Variant
		Return VB6Variant.ConvertFromType(obj)
	End Operator

	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Match
		Return VB6Variant.ConvertToType(Of VB6Match)(var)
	End Operator

#End Region
	Public Overrides Function ToString() As String
		Return Value
	End Function

	Public ReadOnly Property FirstIndex() As Integer
		Get
			Return _firstIndex
		End Get
	End Property

	Public ReadOnly Property Length() As Integer
		Get
			Return _length
		End Get
	End Property

	Public ReadOnly Property SubMatches() As Object
		Get
			Return _subMatches
		End Get
	End Property

	Public ReadOnly Property Value() As String
		Get
			Return _value
		End Get
	End Property
End Class
