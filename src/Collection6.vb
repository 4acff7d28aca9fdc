' Wraps a Visual Basic Collection with VB6-style value semantics: Add stores copies of variants
' and arrays, and keys, positions and indexes are first unwrapped through GetDefaultMember6. A
' string index is treated as a key, and anything else becomes a numeric position. The conversion
' operators let it pass to and from VB6Variant and the underlying Collection.
Imports System.Collections.Generic

Public Class Collection6
    Implements IEnumerable
    Private ReadOnly _collection As Microsoft.VisualBasic.Collection

    Public Sub New()
        _collection = New Microsoft.VisualBasic.Collection
    End Sub
    Friend Sub New(col As Microsoft.VisualBasic.Collection)
        _collection = col
    End Sub
    Public Sub Add(value As Object, Optional key As String = Nothing, Optional before As Object = Nothing, Optional after As Object = Nothing)
        ' Copying before storing keeps later changes by the caller out of the stored item; Clone
        ' on an array is shallow, so objects inside it are still shared.
        If TypeOf value Is VB6Variant Then
            value = New VB6Variant(value) ' copy by value
        ElseIf TypeOf value Is Array Then
            value = DirectCast(value, ICloneable).Clone()
        Else
            value = GetVB6VariantValue(value)
        End If
        before = GetDefaultMember6(before)
        after = GetDefaultMember6(after)
        _collection.Add(value, key, before, after)
    End Sub
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _collection.GetEnumerator()
    End Function

    Public Shared Widening Operator CType(obj As Collection6) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(obj As Collection6) As Microsoft.VisualBasic.Collection
        ' Both conversions with Collection share the same inner collection rather than copying it,
        ' so changes through either side are visible to the other.
        Return obj._collection
    End Operator

    Public Shared Widening Operator CType(var As VB6Variant) As Collection6
        Return VB6Variant.ConvertToType(Of Collection6)(var)
    End Operator

    Public Shared Widening Operator CType(var As Microsoft.VisualBasic.Collection) As Collection6
        Return New Collection6(var)
    End Operator

    Public Sub Remove(index As Object)
        index = GetDefaultMember6(index)
        If TypeOf index Is String Then
            _collection.Remove(FixNullString(index))
        Else
            ' Non-string indexes are positions, which start at 1 in a Visual Basic Collection;
            ' CInt rounds, so 2.5 becomes 2.
            _collection.Remove(CInt(index))
        End If
    End Sub
    Public ReadOnly Property Count As Integer
        Get
            Return _collection.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(index As Object) As Object
        Get
            index = GetDefaultMember6(index)
            If TypeOf index Is String Then
                Return _collection.Item(FixNullString(index))
            End If
            Return _collection.Item(CInt(index))
        End Get
    End Property
End Class
