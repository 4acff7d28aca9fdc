' Wraps a Microsoft.VisualBasic.Collection in the nested Collection class so that items read back
' come out as VB6Variant and Object keys are resolved first. Adds and removals go straight to the
' inner collection, and widening operators convert to and from VB6Variant.
Partial Public Class VB6Var
Public Class Collection
    Implements System.Collections.IEnumerable

    Protected Col As New Microsoft.VisualBasic.Collection

    Public Sub Add(item As [Object], Optional key As String = Nothing, Optional before As [Object] = Nothing, Optional after As [Object] = Nothing)
        Col.Add(item, key, before, after)
    End Sub

    Public Function Count() As Integer
        Return Col.Count()
    End Function

    Public Sub Remove(key As String)
        Col.Remove(key)
    End Sub

    Public Sub Remove(key As Integer)
        Col.Remove(key)
    End Sub

    ''' <summary>
    ''' Bound only when the key's static type is Object. GetDefaultMember6's result replaces the
    ''' key, then an Integer removes by position and a String by key. Any other type, a Long or
    ''' Double included, reaches VB6Errors.InvalidProcedureCall.
    ''' </summary>
    Public Sub Remove(key As [Object])
        key = VB6SpecialMethods.GetDefaultMember6(key, New Object() {})

        If TypeOf key Is Integer Then
            Col.Remove(CInt(key))
            Return
        End If

        If TypeOf key Is String Then
            Col.Remove(CStr(key))
            Return
        End If

        VB6Errors.InvalidProcedureCall(Nothing)
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Col.GetEnumerator()
    End Function

    ''' <summary>
    ''' Positions are 1-based as in the wrapped collection, and CVar6 wraps the stored item.
    ''' </summary>
    Public Function Item(index As Integer) As VB6Variant
        Return VB6VariantMethods.CVar6(Col.Item(index))
    End Function

    Public Function Item(index As String) As VB6Variant
        Return VB6VariantMethods.CVar6(Col.Item(index))
    End Function

    ''' <summary>
    ''' Unlike Remove, the resolved index is passed on untyped, so the wrapped collection's Item
    ''' picks index or key lookup.
    ''' </summary>
    Public Function Item([index] As Object) As VB6Variant
        [index] = VB6SpecialMethods.GetDefaultMember6([index], New Object() {})
        Return VB6VariantMethods.CVar6(Col.Item([index]))
    End Function

    Public Shared Widening Operator CType(obj As Collection) As VB6Variant
        Return VB6Variant.ConvertFromType(Of Collection)(obj)
    End Operator

    Public Shared Widening Operator CType(var As VB6Variant) As Collection
        Return VB6Variant.ConvertToType(Of Collection)(var)
    End Operator
End Class
End Class
