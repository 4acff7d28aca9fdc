Imports System.Text.RegularExpressions

<VB6Object("VBScript_RegExp_55.MatchCollection", DefaultMember:="Item")> Public Class VB6MatchCollection
	Inherits VB6ReadOnlyCollection(Of VB6Match)

	Friend Sub New(ByVal ParamArray matches() As VB6Match)
		For Each match As VB6Match In matches
			Add(Guid.NewGuid.ToString, match)
		Next
	End Sub

#Region "GENERATED CODE: DO NOT EDIT"
	Public Shared Widening Operator CType(ByVal obj As VB6MatchCollection) As VB6Variant
		Return VB6Variant.ConvertFromType(obj)
	End Operator

	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MatchCollection
		Return VB6Variant.ConvertToType(Of VB6MatchCollection)(var)
	End Operator

#End Region

End Class
