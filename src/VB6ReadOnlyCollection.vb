''' <summary>
''' Keeps each item twice, in a list that fixes insertion order and in a dictionary keyed by string,
''' and Add checks for a duplicate key before touching either, so a rejected key changes neither.
''' Enumeration and integer indexing follow the list, counting from zero, while a string key goes to
''' the dictionary and throws KeyNotFoundException when absent. The Object indexer sends a String to
''' the key lookup and converts anything else with CInt, so 2.0 reads index 2.
''' </summary>
Public MustInherit Class VB6ReadOnlyCollection(Of T)
    Implements IEnumerable(Of T)

    Protected Keys As New Dictionary(Of String, T)
    Private ReadOnly _list As New List(Of T)

    Protected Friend Sub Add(ByVal key As String, ByVal item As T)
        If Keys.ContainsKey(key) Then Throw New ArgumentException("Duplicate key")
        _list.Add(item)
        Keys.Add(key, item)
    End Sub

    Protected Friend Sub Clear()
        _list.Clear()
        Keys.Clear()
    End Sub

    Protected Overridable Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _list.GetEnumerator
    End Function

    Protected Overridable Function GetEnumeratorOfT() As System.Collections.Generic.IEnumerator(Of T) Implements System.Collections.Generic.IEnumerable(Of T).GetEnumerator
        Return _list.GetEnumerator
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return _list.Count
        End Get
    End Property

    Default Public Overridable ReadOnly Property Item(ByVal key As Object) As T
        Get
            If TypeOf key Is String Then
                Return Me.Item(CStr(key))
            Else
                Return Me.Item(CInt(key))
            End If
        End Get
    End Property

    Default Public Overridable ReadOnly Property Item(ByVal key As String) As T
        Get
            Return Keys(key)
        End Get
    End Property

    Default Public Overridable ReadOnly Property Item(ByVal index As Integer) As T
        Get
            Return _list(index)
        End Get
    End Property

End Class
