''' <summary>
''' Holds a regular-expression match's submatch strings as a read-only collection that is filled
''' once at construction and can be converted implicitly to and from VB6Variant.
''' </summary>
<VB6Object("VBScript_RegExp_55.SubMatches", DefaultMember:="Item")> _
Public Class VB6SubMatches
    Inherits VB6ReadOnlyCollection(Of String)

    ' internal constructor
    Friend Sub New(ParamArray matches() As String)
        ' add all the submatches
        For Each match As String In matches
            ' Pairs each submatch with a freshly generated GUID string, so repeated submatch texts
            ' stay distinct.
            Add(Guid.NewGuid.ToString, match)
        Next
    End Sub

    ' add support for implicit conversions
    Public Shared Widening Operator CType(obj As VB6SubMatches) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(var As VB6Variant) As VB6SubMatches
        Return VB6Variant.ConvertToType(Of VB6SubMatches)(var)
    End Operator
End Class
