''' <summary>
''' Mimics a control array whose members all give empty results: indexing returns 0, Count, LBound
''' and UBound return 0, enumeration yields no items, and Load and Unload do nothing.
''' </summary>
Public Class VB6UnsupportedControlArray
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' The attribute hides this property from editor member lists; the index is ignored.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Default Public ReadOnly Property Item(ByVal index As Short) As Object
        Get
            Return 0
        End Get
    End Property
    Public ReadOnly Property Count() As Short
        Get
            ' Nothing converts to 0 for a Short.
            Return Nothing
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Each call enumerates a fresh empty list, so a For Each body never runs.
        Return (New System.Collections.Generic.List(Of Object)).GetEnumerator
    End Function
    Public Sub Load(ByVal index As Short)

    End Sub
    Public Sub Unload(ByVal index As Short)
    End Sub
    Public Function LBound() As Short
        Return Nothing
    End Function
    Public Function UBound() As Short
        Return Nothing
    End Function
End Class
