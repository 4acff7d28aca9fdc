Option Strict On
Option Explicit On

Imports System.Collections.Generic

<VB6Object("Scripting.Dictionary", DefaultMember:="Item")> _
Public Class VB6Dictionary
    Implements System.Collections.IEnumerable

    Private _compareMode As Scripting.CompareMethod = Scripting.CompareMethod.BinaryCompare

    Private _comparer As New DictionaryComparer
    ''' <summary>
    ''' The dictionary holds this comparer instance itself, so changing CaseInsensitive changes how
    ''' existing keys are matched.
    ''' </summary>
    Private _dictionary As New Dictionary(Of Object, Object)(_comparer)

    Private Class DictionaryComparer
        Implements IEqualityComparer(Of Object)
        Public CaseInsensitive As Boolean
        Public Overloads Function Equals(ByVal x As Object, ByVal y As Object) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of Object).Equals
            'Returns whether the arguments x and y are equal: Both x and y can either contain the underlying value, or else be references to VB6Variant classes.
            'This comparison works for numbers, Strings, Date/Times and class references.  
            If KeyIsNumeric(x) Then 'Note that VB6Variant values are passed as the value they contain.  x,y will never be VB6Variant.
                If Not KeyIsNumeric(y) Then Return False
                ' All numeric types compare by value, so Int32 1, Byte 1 and Double 1.0 are the
                ' same key. Boolean converts as in VB: True becomes -1.
                Return CDbl(x) = CDbl(y)
            ElseIf KeyIsNumeric(y) Then
                ' A number never matches a non-number, so 1 and "1" are separate keys.
                Return False
            End If
            If TypeOf (x) Is String AndAlso TypeOf (y) Is String Then Return String.Compare(x.ToString, y.ToString, CaseInsensitive) = 0

            'This is the default behavior Dictionary uses when working with class types: Only if both keys refer to the same object are they considered equal.
            Return Object.Equals(DirectCast(x, Object), DirectCast(y, Object))
        End Function

        Public Overloads Function GetHashCode(ByVal obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
            'This defines the requirement that for any object x,y, if EqualsTo(x,y) then GetHashCode(x) = GetHashCode(y)
            'This implementation is simply to follow this requirement as well as optimize for the most common case that only numbers and strings need to be used as dictionary keys.
            If KeyIsNumeric(obj) Then
                ' Hashing the Double keeps equal numbers of different types in the same bucket, as
                ' Equals requires.
                Return CDbl(obj).GetHashCode
            ElseIf TypeOf (obj) Is String Then
                ' Lowercasing the hash keeps "Key" and "KEY" in one bucket when Equals ignores
                ' case.
                If CaseInsensitive Then Return obj.ToString.ToLower.GetHashCode
            End If
            Return obj.ToString.GetHashCode
        End Function

        Private Function KeyIsNumeric(ByVal key As Object) As Boolean
            Return TypeOf key Is Int16 OrElse TypeOf key Is Int32 OrElse TypeOf key Is Int64 OrElse TypeOf key Is Byte _
                OrElse TypeOf key Is Boolean OrElse TypeOf key Is Single OrElse TypeOf key Is Double OrElse TypeOf key Is Decimal
        End Function
    End Class

    'Dictionary does not allow Nothing to be used as a key.  However, it seems that in VB6 it is possible to add a Nothing key value into the Dictionary, so
    'we use a placeholder object here.
    Private Shared s_nothingKey As Object = New Object

    Public Sub Add(ByVal key As Object, ByVal value As Object)
        'Note that only single values or whole arrays can be used with Dictionaries (you cannot extract nor assign an array element).
        'Therefore there is no ambiguity here regarding how to copy arrays.
        'Note that it is legal in VB6 to store Variants in a Dictionary and then later change the variant's type.
        'Surprisingly, assignment does NOT make a copy of the variant.  It is therefore not like a primitive type when assigned, it's like an object instead.
        key = GetKeyValue(key)
        ' The duplicate check runs after key normalization, so Nothing and variant-wrapped keys
        ' collide with their plain equivalents.
        If _dictionary.ContainsKey(key) Then Err.Raise(457)  'Dictionary already contains key exception

        If TypeOf (value) Is VB6Variant Then
            'Assignment of one variant to another does not make a copy, so the type has to be different, hence the wrapper is copied rather thanjust its contents.
            value = New VB6Variant(value)
        ElseIf TypeOf (value) Is Array Then
            ' The stored array is a shallow clone, so later changes to the caller's array elements
            ' are not seen.
            value = DirectCast(value, ICloneable).Clone
        Else : value = VB6VariantMethods.GetVB6VariantValue(value)
        End If

        _dictionary.Add(key, value)
    End Sub
    Public Function Exists(ByVal key As Object) As Boolean
        key = GetKeyValue(key)
        Return _dictionary.ContainsKey(key)
    End Function
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumerates a copied key array, so removing entries inside For Each does not invalidate
        ' the loop.
        Return Keys.GetEnumerator
    End Function

    Private Function GetKeyValue(ByVal key As Object) As Object 'This code is needed to because key values (like Items) can be Nothing or VB6Variant
        ' Nothing maps to one shared sentinel object, and Keys turns it back into Nothing.
        If key Is Nothing Then Return s_nothingKey
        Return VB6VariantMethods.GetVB6VariantValue(key)
    End Function
    Public Function Items() As Object()
        ' When Count is 0 the bound is -1, which gives an empty array.
        Dim aArray(Count - 1) As Object
        _dictionary.Values.CopyTo(aArray, 0)
        Return aArray
    End Function
    Public Function Keys() As Object()
        Dim aArray(Count - 1) As Object
        _dictionary.Keys.CopyTo(aArray, 0)
        ' Keys are unique, so at most one sentinel can be present.
        Dim index As Integer = Array.IndexOf(aArray, s_nothingKey) 'Determine whether NothingKey is one of the Dictionary's keys
        If index >= 0 Then aArray(index) = Nothing 'If so, replace it with Nothing
        Return aArray
    End Function
    Public Shared Widening Operator CType(ByVal obj As VB6Dictionary) As VB6Variant  'Needed to support storing Dictionary class in a VB6Variant for ADODB DataTypeEnum of adIDispatch
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Dictionary  'Needed to support storing Dictionary class in a VB6Variant for ADODB DataTypeEnum of adIDispatch
        Return VB6Variant.ConvertToType(Of VB6Dictionary)(var)
    End Operator
    Public Sub Remove(ByVal key As Object)
        key = GetKeyValue(key)
        If Not _dictionary.ContainsKey(key) Then Err.Raise(32811, , "Method 'Remove' of object 'IDictionary' failed.") 'Match err msg and err num in real VB6.
        _dictionary.Remove(key)
    End Sub
    Public Sub RemoveAll()
        _dictionary.Clear()
    End Sub

    Public Property CompareMode() As Scripting.CompareMethod
        Get
            Return _compareMode
        End Get
        Set(ByVal value As Scripting.CompareMethod)
            ' The mode can change only while the dictionary is empty, because existing keys were
            ' hashed under the old mode.
            If Me.Count > 0 Then VB6Errors.InvalidProcedureCall(Nothing)

            _compareMode = value
            ' BinaryCompare (0) is case-sensitive. Any other mode, for example TextCompare (1),
            ' ignores case.
            _comparer.CaseInsensitive = CBool(value)
        End Set
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            Return _dictionary.Count
        End Get
    End Property
    Default Public Property Item(ByVal key As Object) As Object
        Get
            key = GetKeyValue(key)
            ' Reading a missing key adds it with the value "" as a side effect.
            If Not Exists(key) Then Call Add(key, "")
            Return _dictionary.Item(key)
        End Get
        Set(ByVal value As Object)
            key = GetKeyValue(key)
            If Not Exists(key) Then
                Add(key, value)
            Else
                ' An overwrite stores the value as given, without the variant copy or array clone
                ' that Add performs.
                _dictionary.Item(key) = value
            End If
        End Set
    End Property

    Public WriteOnly Property Key(ByVal oldKey As Object) As Object
        Set(ByVal value As Object)
            'Presumes that the old key exists.  Note Exists(oldkey) must be true, or else an exception is thrown 
            oldKey = GetKeyValue(oldKey)
            If Not Exists(oldKey) Then Err.Raise(32811)
            Dim it As Object = Me.Item(oldKey)
            value = GetKeyValue(value)
            If _dictionary.ContainsKey(value) AndAlso Not _comparer.Equals(oldKey, value) Then Err.Raise(457)  'Dictionary already contains key exception
            ' The old entry is removed first, so a key can be renamed to an equal key, for example
            ' a case change in text mode.
            _dictionary.Remove(oldKey)
            _dictionary.Add(value, it)
        End Set
    End Property

End Class
