''' <summary>
''' Keyed collection with 1-based public indexes. _values and _keys are parallel lists that always
''' have the same length and order. _indices maps each key to its 1-based position, but entries at
''' or after _firstInvalidIndex may be stale. They are rebuilt lazily by IndexFromKey.
''' </summary>
Public Class VB6Collection(Of T)
    Implements IList, ICollection
    Implements IEnumerable

    ' a dictionary of keys
    Private ReadOnly _indices As StringDictionary(Of Integer)
    ''' <summary>
    ''' Holds Nothing at the position of every element that was added without a key.
    ''' </summary>
    Private ReadOnly _keys As List(Of String)
    Private ReadOnly _values As List(Of T)
    ' when >0, caches the value of the first invalid index; otherwise, no invalid indices in the list
    Private _firstInvalidIndex As Integer
    ' the object used to synchronize access (if any)
    Private _syncRoot As Object

    Public Sub New()
        _indices = New StringDictionary(Of Integer)
        _keys = New List(Of String)
        _values = New List(Of T)
        ' Integer.MaxValue means every entry in _indices is current.
        _firstInvalidIndex = Integer.MaxValue
    End Sub

    ''' <summary>
    ''' Hidden from the editor; returns the same snapshot enumerator as GetEnumerator.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Function _NewEnum() As IEnumerator
        Return GetEnumerator()
    End Function

    ' add an element; key is optional and usually omitted for "object" collections
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
    Public Sub Add(ByVal value As T, Optional key As String = Nothing, Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing)
        ' see if we have to create copies of value 
        If GetType(T) Is GetType(Object) Then
            ' "object" collection: try revealing the default member
            value = CType(GetVB6VariantValue(CObj(value)), T)
        ElseIf GetType(T) Is GetType(VB6Variant) Then
            ' Every element is stored inside a new VB6Variant created here, not in the instance
            ' the caller passed.
            value = CType(CObj(New VB6Variant(CObj(value))), T)
        Else
            ' add a copy of the original value if it's an Array
            If TypeOf value Is Array Then value = CType(CType(value, ICloneable).Clone, T)
        End If
        ' get default member of before and after
        before = GetDefaultMember6(before)
        ' Passing both before and after raises InvalidProcedureCall.
        after = GetDefaultMember6(after)
        ' find out which index we have to add value to
        Dim index As Integer
        If before IsNot Nothing Then
            If after IsNot Nothing Then InvalidProcedureCall()
            ' The new element takes the position of before, and before moves up by one.
            index = IndexFromArgument(before)
        ElseIf after IsNot Nothing Then
            ' after:=2 gives index 3, so the element lands at list position 2, just past element
            ' 2.
            index = IndexFromArgument(after) + 1
        Else
            ' With no before or after, index is Count + 1, which appends.
            index = _values.Count + 1
        End If

        ' handle the optional key
        If key IsNot Nothing Then
            ' The key is registered before either list changes. A key that is already used
            ' therefore leaves the collection unchanged.
            Try
                key = FixNullString0(key)
                ' throw an exception if key is already used
                _indices.Add(key, index)
            Catch
                ' Any failure while registering the key is reported as error 457.
                Err.Raise(457, , "The key is already associated with an element of this collection")
            End Try
        End If

        ' actually add value to the list or insert it in the appropriate spot
        If index > _values.Count Then
            ' Any index past the end appends, so no later element shifts and no dictionary entry
            ' goes stale.
            _values.Add(value)
            _keys.Add(key)
        Else
            ' add a new element and shift all elements that follow
            _values.Insert(index - 1, value)
            _keys.Insert(index - 1, key)

            ' Every element from index on moves up by one: store the new position of each key.
            For i As Integer = index To _keys.Count
                If _keys(i - 1) IsNot Nothing Then _indices(_keys(i - 1)) = i
            Next
        End If
    End Sub

    ' add several elements at once
    Public Sub AddRange(ByVal ParamArray values() As T)
        For Each value As T In values
            Add(value, Nothing, Nothing, Nothing)
        Next
    End Sub

    ' add several elements and optionally keys at once
    Public Sub AddRange(ByVal values As IEnumerable(Of T), Optional ByVal keys As IEnumerable(Of String) = Nothing)
        ' Without keys, each value is simply appended.
        If keys Is Nothing Then
            For Each value As T In values
                Add(value, Nothing, Nothing, Nothing)
            Next
        Else
            Dim itk As IEnumerator(Of String) = keys.GetEnumerator
            For Each value As T In values
                ' Stops at the shorter sequence; values beyond the last key are not added. A
                ' Nothing key adds the value without a key.
                If itk.MoveNext = False Then Exit Sub
                Add(value, itk.Current)
            Next
        End If
    End Sub

    ' remove all items in this collection
    Public Sub Clear()
        _values.Clear()
        _keys.Clear()
        _indices.Clear()
        ' An empty collection has no stale indexes.
        _firstInvalidIndex = Integer.MaxValue
    End Sub

    ' return True if key exists
    Public Function Contains(ByVal key As String) As Boolean
        ' this won't update _firstInvalidIndex
        ' the indices in the dictionary will be updated when calling the Item property
        Return _indices.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Enumerates values only, over a copy. Adding or removing items inside For Each does not
    ''' affect the loop.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' enumerate over a snapshot of the values
        Return _values.ToArray.GetEnumerator
    End Function

    ''' <summary>
    ''' Strings are looked up as keys, and Int16/Int32 values are used as they are. Any other
    ''' numeric value is floored: 2.7 gives 2, and -0.5 gives -1. Values that cannot convert raise
    ''' InvalidProcedureCall. The result is not range-checked here.
    ''' </summary>
    Private Function IndexFromArgument(ByVal arg As Object) As Integer
        ' convert whatever is in the Key parameter into a list index
        ' this exists mainly to support all implicit conversions from a Variant to integer index
        If TypeOf arg Is String Then
            ' it might fail if it's not an existing key
            Return IndexFromKey(arg.ToString())
        ElseIf TypeOf arg Is Int16 Or TypeOf arg Is Int32 Then
            ' this is the most frequent case anyway
            Return CInt(arg)
        Else
            Try
                Return CInt(Math.Floor(CDbl(arg)))
            Catch
                InvalidProcedureCall()
            End Try
        End If
    End Function

    ''' <summary>
    ''' An unknown key raises InvalidProcedureCall. A stored index below _firstInvalidIndex is
    ''' trusted. Otherwise the keys are rescanned from _firstInvalidIndex, rewriting each entry
    ''' until the target is found. Example: keys a, b, c, then remove 1. Looking up c rewrites b=1
    ''' and c=2, then _firstInvalidIndex becomes 3. Since 3 &gt; Count, it resets to
    ''' Integer.MaxValue.
    ''' </summary>
    Private Function IndexFromKey(ByVal key As String) As Integer
        ' convert from key into a list index
        ' this method is seldom called so optimization is not a key issue
        key = FixNullString0(key)
        Dim value As Integer = Nothing
        If Not _indices.TryGetValue(key, value) Then
            ' InvalidProcedureCall fires an exception
            InvalidProcedureCall()
        End If

        ' there is an existing key
        If value >= _firstInvalidIndex Then
            ' we have at least one inconsistent index in the dictionary, so we must 
            ' loop from _firstInvalidIndex until we find the target key or we have 
            ' reevaluated all indices in the list
            For i As Integer = _firstInvalidIndex To _keys.Count
                ' get the key at position i and store its index in the _indices dictionary
                Dim crtKey As String = _keys.Item(i - 1)
                ' Elements without a key have no dictionary entry to rewrite.
                If crtKey IsNot Nothing Then
                    _indices.Item(crtKey) = i
                    ' The match here is case-insensitive under the invariant culture.
                    If String.Equals(key, crtKey, StringComparison.InvariantCultureIgnoreCase) Then
                        ' found the target, return its value
                        value = i
                        _firstInvalidIndex = value + 1
                        ' When the target was the last element, every entry is now current.
                        If _firstInvalidIndex > _keys.Count Then _firstInvalidIndex = Integer.MaxValue
                        Return value
                    End If
                End If
            Next i
        End If
        ' the dictionary is OK, return index from _indices
        Return value
    End Function

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Collection(Of T)
        Return VB6Variant.ConvertToType(Of VB6Collection(Of T))(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6Collection(Of T)) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Collection(Of T))(obj)
    End Operator


    ' remove a previously added element
    Public Sub Remove(ByVal key As VB6Variant)
        ' Unwraps the variant and removes by the key or index it holds.
        Remove(GetVB6VariantValue(CObj(key)))
    End Sub

    ' remove an element specified by numeric index
    Public Sub Remove(ByVal index As Short)
        Remove(CInt(index))
    End Sub

    ' remove an element specified by numeric index
    Public Sub Remove(ByVal index As Integer)
        ' argument validation
        ValidateIndex(index)

        ' if the element has a key, update the _indices() dictionary
        Dim indexedKey As String = _keys(index - 1)
        ' The key must be read from _keys before RemoveAt discards it.
        If indexedKey IsNot Nothing Then
            _indices.Remove(indexedKey)
        End If

        ' shift the remaining elements by one position
        _values.RemoveAt(index - 1)
        _keys.RemoveAt(index - 1)

        ' if we have removed the last element and no earlier index is stale, there are no invalid
        ' indices anymore; otherwise, just update the first invalid index
        If index > _values.Count AndAlso _firstInvalidIndex > index Then
            _firstInvalidIndex = Integer.MaxValue
        ElseIf _firstInvalidIndex > index Then
            _firstInvalidIndex = index
        End If
    End Sub

    ' remove an element specified by generic key (index or key)
    Public Sub Remove(ByVal key As Object)
        ' Nothing or a String is treated as a key. Anything else goes through CInt, which rounds
        ' rather than floors: Remove(2.7) removes element 3.
        key = GetDefaultMember6(key)
        If key Is Nothing OrElse TypeOf key Is String Then
            Remove(FixNullString(key))
        Else
            Remove(CInt(key))
        End If
    End Sub

    ' remove an element specified by key
    Public Sub Remove(ByVal key As String)
        Remove(IndexFromKey(key))
    End Sub

    Public Sub RemoveRange(ByVal ParamArray keys() As String)
        For Each key As String In keys
            Remove(key)
        Next
    End Sub

    ' remove several elements at one time (using indices)
    Public Sub RemoveRange(ByVal indices As IEnumerable(Of Short))
        ' sort indices so that they are removed in a convenient order
        Dim lst As New List(Of Short)(indices)
        ' Removing in descending order keeps the remaining indexes pointing at their original
        ' elements. Removing {2, 4} deletes 4 first, then 2. A duplicate such as {3, 3} removes
        ' element 3 and the element that followed it.
        lst.Sort()
        lst.Reverse()
        For Each index As Short In lst
            Remove(index)
        Next
    End Sub

    ' overload for Integers
    Public Sub RemoveRange(ByVal indices As IEnumerable(Of Integer))
        ' CShort raises OverflowException for values outside -32768 to 32767.
        RemoveRange(indices.Select(Function(i) CShort(i)))
    End Sub

    ' remove several elements at one time (using keys)
    Public Sub RemoveRange(ByVal keys As IEnumerable(Of String))
        For Each key As String In keys
            Remove(key)
        Next
    End Sub

    ' overload for ParamArray indices
    Public Sub RemoveRange(ByVal ParamArray indices() As Integer)
        ' A caller who passes an explicit array sees it reordered in place.
        Array.Sort(indices)
        Array.Reverse(indices)
        For Each index As Integer In indices
            Remove(index)
        Next
    End Sub

    Private Sub ValidateIndex(ByVal index As Integer)
        ' Valid indexes run from 1 to Count, so an empty collection rejects every index.
        If index < 1 OrElse index > _values.Count Then SubscriptOutOfRange()
    End Sub


    ' *********************************************************************************
    '  Public properties
    ' *********************************************************************************

    Public ReadOnly Property Count() As Integer
        Get
            Return _values.Count
        End Get
    End Property

    Default Public Property Item(ByVal key As Object) As T
        Get
            key = GetDefaultMember6(key)
            ' Nothing or a String is treated as a key; any other value is rounded by CInt.
            If key Is Nothing OrElse TypeOf key Is String Then
                Return Me.Item(FixNullString(key))
            Else
                Return Me.Item(CInt(key))
            End If
        End Get
        Set(ByVal value As T)
            key = GetDefaultMember6(key)
            If key Is Nothing OrElse TypeOf key Is String Then
                Me.Item(FixNullString(key)) = value
            Else
                Me.Item(CInt(key)) = value
            End If
        End Set
    End Property

    Default Public Property Item(ByVal index As Short) As T
        Get
            Return Me.Item(CInt(index))
        End Get
        Set(ByVal value As T)
            Me.Item(CInt(index)) = value
        End Set
    End Property

    Default Public Property Item(ByVal index As Integer) As T
        Get
            ValidateIndex(index)
            Return _values.Item(index - 1)
        End Get
        Set(ByVal value As T)
            ValidateIndex(index)
            _values.Item(index - 1) = value
        End Set
    End Property

    ''' <summary>
    ''' Setting replaces the value but keeps its key. An unknown key raises an error and never adds
    ''' an element.
    ''' </summary>
    Default Public Property Item(ByVal key As String) As T
        Get
            Return _values.Item(IndexFromKey(key) - 1)
        End Get
        Set(ByVal value As T)
            _values.Item(IndexFromKey(key) - 1) = value
        End Set
    End Property

    Default Public Property Item(ByVal key As VB6Variant) As T
        Get
            Return Me.Item(GetVB6VariantValue(CObj(key)))
        End Get
        Set(ByVal value As T)
            Me.Item(GetVB6VariantValue(CObj(key))) = value
        End Set
    End Property


    ' *********************************************************************************
    '  ICollection private interface
    ' *********************************************************************************

    Private ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            ' Created on first use. CompareExchange makes concurrent first callers all receive the
            ' same object.
            If _syncRoot Is Nothing Then
                Threading.Interlocked.CompareExchange(Of Object)(_syncRoot, New Object, Nothing)
            End If
            Return _syncRoot
        End Get
    End Property

    ' collection is not synchronized
    Private ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property


    ' *********************************************************************************
    '  IList private interface
    ' *********************************************************************************

    Private Function IListAdd(ByVal value As Object) As Integer Implements System.Collections.IList.Add
        Add(CType(value, T))
        ' IList positions are 0-based, so the appended element is at Count - 1.
        Return _values.Count - 1
    End Function

    ' clear the collection
    Private Sub IListClear() Implements System.Collections.IList.Clear
        Clear()
    End Sub

    ' true if the collection contains a specified value
    Private Function Contains(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
        Return _values.Contains(CType(value, T))
    End Function

    Private Sub CopyTo(ByVal array As System.Array, ByVal arrayIndex As Integer) Implements System.Collections.ICollection.CopyTo
        ' array must be a T(); any other array type fails the DirectCast.
        _values.CopyTo(DirectCast(array, T()), arrayIndex)
    End Sub

    ' number of items in collection
    Private ReadOnly Property ICount() As Integer Implements System.Collections.ICollection.Count
        Get
            Return Count
        End Get
    End Property

    ' collection is not read-only
    Private ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
        Get
            Return False
        End Get
    End Property

    ' collection is not fixed-size
    Private ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
        Get
            Return False
        End Get
    End Property

    ' remove a given element
    Private Sub IListRemove(ByVal value As Object) Implements System.Collections.IList.Remove
        ' Only the first match is removed. A value that is not found gives index -1, so Remove(0)
        ' raises SubscriptOutOfRange.
        Dim index As Integer = _values.IndexOf(CType(value, T))
        Remove(index + 1)
    End Sub

    ' a function that returns the index of a given element in the collection
    ' (not part of VB6 collection, but useful and widely used)
    Private Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
        ' Returns a 0-based position, unlike the 1-based Item property.
        Return _values.IndexOf(CType(value, T))
    End Function

    ' insert new item at specified index
    Private Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
        Add(CType(value, T), Nothing, index + 1)
    End Sub

    ' get or set the value of the index-th item in the collection
    Private Property IItem(ByVal index As Integer) As Object Implements System.Collections.IList.Item
        Get
            ' 0-based, unlike the default Item property.
            Return _values.Item(index)
        End Get
        Set(ByVal value As Object)
            _values.Item(index) = CType(value, T)
        End Set
    End Property

    ' remove item at specified index
    Private Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
        Remove(index + 1)
    End Sub
End Class

''' <summary>
''' Because T is Object, Add resolves the default member of every value it stores.
''' </summary>
Public Class VB6Collection
    Inherits VB6Collection(Of Object)
End Class
