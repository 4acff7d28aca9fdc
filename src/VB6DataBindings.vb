''' <summary>
''' Exposes an enumerable collection of VB6DataBinding objects with lookup by one-based position or
''' by property name. The Object indexer sends a String to the name lookup and anything else through
''' CInt to the position lookup. Enumeration walks the private list in insertion order, and no
''' member of the class adds items.
''' </summary>
<VB6Object("VBRUN.DataBindings", DefaultMember:="Item")>
Public Class VB6DataBindings
    Implements IEnumerable

    Private ReadOnly _dataBindings As New List(Of VB6DataBinding)()

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _dataBindings.GetEnumerator()
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6DataBindings) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DataBindings)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DataBindings
        Return VB6Variant.ConvertToType(Of VB6DataBindings)(var)
    End Operator

    Public ReadOnly Property Count() As Integer
        Get
            Return _dataBindings.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Object) As VB6DataBinding
        Get
            If TypeOf index Is String Then
                Return Me(CStr(index))
            Else
                Return Me(CInt(index))
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As VB6DataBinding
        Get
            ' Counts from one: index 1 returns the first list element, and 0 or any value above
            ' Count falls outside the list.
            Return Me._dataBindings.Item(index - 1)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal key As String) As VB6DataBinding
        Get
            For Each binding As VB6DataBinding In Me._dataBindings
                ' Both sides are lowered, so "Text" matches "TEXT". The first match is returned,
                ' so with duplicate names the earliest binding wins.
                If binding.PropertyName.ToLower() = key.ToLower() Then Return binding
            Next

            ' Reached only when no binding matches; the Return below runs only if this call
            ' returns.
            Call VB6Errors.InvalidProcedureCall(Nothing)
            Return Nothing
        End Get
    End Property
End Class
