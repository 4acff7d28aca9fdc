Public Class VB6Array(Of T)
    Implements System.Collections.IEnumerable, ICloneable, IVB6Array, IDisposable

    Protected Friend Items() As T, LBound1 As Integer, LBound2 As Integer, LBound3 As Integer
    ''' <summary>
    ''' Length2 and Length3 default to 1 so the element count product is correct for rank 1.
    ''' </summary>
    Protected Friend Length1 As Integer, Length2 As Integer = 1, Length3 As Integer = 1
    Protected Friend UBound1 As Integer, UBound2 As Integer, UBound3 As Integer
    Protected Friend Rank As Integer


    ' use this constructor to create arrays with explicit index and lower bound
    Sub New(ParamArray bounds As Integer())
        Select Case bounds.Length
            Case 0
                ' this is an uninitialized array
                Rank = 0
            ' Arguments come in lower/upper pairs, one pair per dimension.
            Case 2, 4, 6
                ' this is really an array with given bounds
                Rank = bounds.Length \ 2
                [ReDim](bounds)
            Case Else
                Throw New ArgumentException("Invalid number of arguments")
        End Select
    End Sub


    ' clear function, rank independent
    Public Sub Clear() Implements IVB6Array.Clear
        ' Elements are reset to the default of T. Bounds and rank are kept.
        Array.Clear(Items, 0, Items.Length)
    End Sub

    ' implements ICloneable
    Private Function PrivateClone() As Object Implements ICloneable.Clone
        ' An uninitialized array clones to another uninitialized array.
        If Items Is Nothing Then
            Return New VB6Array(Of T)()
        Else
            ' MemberwiseClone copies the bounds and rank. Items is then cloned so the two arrays
            ' don't share storage, but reference-type elements are still shared.
            Dim varCopy As VB6Array(Of T) = DirectCast(MemberwiseClone(), VB6Array(Of T))
            varCopy.Items = Items.Clone()
            Return varCopy
        End If

    End Function

    ' public version
    Public Function Clone() As VB6Array(Of T)
        Return DirectCast(PrivateClone(), VB6Array(Of T))
    End Function

    ' copy one array into another array (with same rank but possibly different bounds)
    Public Sub Copy(dest As VB6Array(Of T))
        If Rank <> dest.Rank Then Throw New ArgumentException("Copy between arrays with different rank isn't supported")

        Dim startIndex As Integer, endIndex As Integer

        Select Case Rank
            Case 1
                ' Only the overlapping index range is copied, and elements keep their subscripts.
                ' If the ranges don't overlap, startIndex exceeds endIndex and nothing is copied.
                startIndex = Math.Max(LBound1, dest.LBound1)
                endIndex = Math.Min(UBound1, dest.UBound1)
                For index As Integer = startIndex To endIndex
                    dest(index) = Me(index)
                Next

            Case 2
                startIndex = Math.Max(LBound2, dest.LBound2)
                endIndex = Math.Min(UBound2, dest.UBound2)
                ' VB evaluates For limits once, so reusing startIndex and endIndex for the inner
                ' range below leaves this loop's range unchanged.
                For index As Integer = startIndex To endIndex
                    startIndex = Math.Max(LBound1, dest.LBound1)
                    endIndex = Math.Min(UBound1, dest.UBound1)
                    For index2 As Integer = startIndex To endIndex
                        dest(index2, index) = Me(index2, index)
                    Next
                Next

            Case Else
                startIndex = Math.Max(LBound3, dest.LBound3)
                endIndex = Math.Min(UBound3, dest.UBound3)
                For index3 As Integer = startIndex To endIndex
                    startIndex = Math.Max(LBound2, dest.LBound2)
                    endIndex = Math.Min(UBound2, dest.UBound2)

                    For index2 As Integer = startIndex To endIndex
                        startIndex = Math.Max(LBound1, dest.LBound1)
                        endIndex = Math.Min(UBound1, dest.UBound1)
                        For index1 As Integer = startIndex To endIndex
                            dest(index1, index2, index3) = Me(index1, index2, index3)
                        Next
                    Next
                Next
        End Select
    End Sub

    ' implements the IVB6Array interface
    Private Function ICloneVB6Array_Clone(deepCloning As Boolean) As Object Implements IVB6Array.Clone
        Dim varCopy As VB6Array(Of T) = Clone()
        If deepCloning Then
            varCopy.Items = VB6Support.CloneArray6(Of T)(Items, True)
        End If
        Return varCopy
    End Function


    ' implements the IDisposable interface
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Elements are only released when T implements IDisposable and the array is initialized.
        ' Otherwise Dispose does nothing.
        If Items IsNot Nothing AndAlso GetType(IDisposable).IsAssignableFrom(GetType(T)) Then
            For Each item As T In Items
                VB6SpecialMethods.SetNothing6(Of T)(item)
            Next
        End If
    End Sub


    ' convert from .NET array
    Public Shared Function FromArray(arr() As T) As VB6Array(Of T)
        ' The passed array becomes the storage itself and replaces the one the constructor
        ' allocated. Changes through either one show in the other.
        Return New VB6Array(Of T)(0, arr.Length - 1) With {.Items = arr}
    End Function

    Public Shared Function FromArray(arr(,) As T) As VB6Array(Of T)
        Dim retVal As New VB6Array(Of T)(0, arr.GetUpperBound(0), 0, arr.GetUpperBound(1))
        For i As Integer = 0 To retVal.Length1 - 1
            For j As Integer = 0 To retVal.Length2 - 1
                retVal(i, j) = arr(i, j)
            Next
        Next
        Return retVal
    End Function

    Public Shared Function FromArray(arr(,,) As T) As VB6Array(Of T)
        Dim retVal As New VB6Array(Of T)(0, arr.GetUpperBound(0), 0, arr.GetUpperBound(1), 0, arr.GetUpperBound(2))
        For i As Integer = 0 To retVal.Length1 - 1
            For j As Integer = 0 To retVal.Length2 - 1
                For k As Integer = 0 To retVal.Length3 - 1
                    retVal(i, j, k) = arr(i, j, k)
                Next
            Next
        Next
        Return retVal
    End Function


    ' implements the IVB6Array interface
    Private Function ICloneVB6Array_GetType() As Type Implements IVB6Array.GetType
        Return Items.GetType()
    End Function

    ' implements the IEnumerable interface
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Items.GetEnumerator()
    End Function


    ' return the index of the n-th item in a 1-dimension array; SubscriptOutOfRange() is
    ' raised if the array rank is wrong
    Protected Overridable Function GetItemIndex(index As Integer, Optional reading As Boolean = False) As Integer
        ' get the index in the underlying storage array
        If Rank <> 1 Then VB6Errors.SubscriptOutOfRange(Nothing)
        Return index - LBound1
    End Function


    ' return the index of the n.m-th item in a 2-dimension array
    Protected Overridable Function GetItemIndex(index As Integer, index2 As Integer, Optional reading As Boolean = False) As Integer
        ' get the index in the underlying storage array
        If Rank <> 2 OrElse index < LBound1 OrElse index > UBound1 OrElse index2 < LBound2 OrElse index2 > UBound2 Then VB6Errors.SubscriptOutOfRange(Nothing)
        ' Storage is column-major: the first index varies fastest. For bounds (1,3, 0,1), Length1
        ' = 3, so element (2,1) maps to 2-1 + (1-0)*3 = 4.
        Return index - LBound1 + (index2 - LBound2) * Length1
    End Function


    ' return the index of the n.m.k-th item in a 3-dimension array
    Protected Overridable Function GetItemIndex(index As Integer, index2 As Integer, index3 As Integer, Optional reading As Boolean = False) As Integer
        ' get the index in the underlying storage array
        If Rank <> 3 OrElse index < LBound1 OrElse index > UBound1 OrElse index2 < LBound2 OrElse index2 > UBound2 _
            OrElse index3 < LBound3 OrElse index3 > UBound3 Then VB6Errors.SubscriptOutOfRange(Nothing)
        ' Same layout extended to three indexes. For bounds (0,1, 0,2, 0,3), element (1,2,3) maps
        ' to 1 + (2 + 3*3)*2 = 23.
        Return index - LBound1 + (index2 - LBound2 + (index3 - LBound3) * Length2) * Length1
    End Function


    ' Implements the IVB6Array interface
    Private Function ICloneVB6Array_GetValue(ParamArray args() As Integer) As Object Implements IVB6Array.GetValue
        ' Any rank other than 1 or 2 is handled as rank 3.
        If Rank = 1 Then
            Return Item(args(0))
        ElseIf Rank = 2 Then
            Return Item(args(0), args(1))
        Else
            Return Item(args(0), args(1), args(2))
        End If
    End Function

    ' implements the VB6 LBound() function
    Public Function LBound(Optional rank As Integer = 1) As Integer Implements IVB6Array.LBound
        ' A rank argument of 3 falls through to LBound3.
        If rank < 1 OrElse rank > Me.Rank Then
            ' error 9: Subscript out of range
            VB6Errors.SubscriptOutOfRange(Nothing)
        ElseIf rank = 1 Then
            Return LBound1
        ElseIf rank = 2 Then
            Return LBound2
        End If
        Return LBound3
    End Function


    Public Shared Widening Operator CType(varDest As VB6Variant) As VB6Array(Of T)
        Return VB6Variant.ConvertToType(Of VB6Array(Of T))(varDest)
    End Operator

    Public Shared Widening Operator CType(obj As VB6Array(Of T)) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    ' implements the VB6 UBound() function
    Public Function UBound(Optional rank As Integer = 1) As Integer Implements IVB6Array.UBound
        ' A rank argument of 3 falls through to UBound3.
        If rank < 1 OrElse rank > Me.Rank Then
            ' error 9: Subscript out of range
            VB6Errors.SubscriptOutOfRange(Nothing)
        ElseIf rank = 1 Then
            Return UBound1
        ElseIf rank = 2 Then
            Return UBound2
        End If
        Return UBound3
    End Function


    ' To ReDim a VB6 array we replace the underling .NET object created by the New() constructor with 
    ' another .NET array, initialized with the correct bounds and number of elements
    Public Sub [ReDim](ParamArray bounds() As Integer) Implements IVB6Array.ReDim
        ' An uninitialized array takes its rank from the first ReDim. After that, the rank can't
        ' change.
        If Rank = 0 Then
            Rank = bounds.Length \ 2
        ElseIf bounds.Length \ 2 <> Rank Then
            ' error 9: Subscript out of range
            VB6Errors.SubscriptOutOfRange(Nothing)
        End If
        LBound1 = bounds(0)
        UBound1 = bounds(1)
        Length1 = UBound1 - LBound1 + 1

        ' Length2 and Length3 are reset to 1 for lower ranks, so the product below and the index
        ' formulas stay valid. Bounds (1,3, 0,1) give 3*2 = 6 elements.
        If Rank >= 2 Then
            LBound2 = bounds(2)
            UBound2 = bounds(3)
            Length2 = UBound2 - LBound2 + 1
        Else
            Length2 = 1
        End If

        If Rank >= 3 Then
            LBound3 = bounds(4)
            UBound3 = bounds(5)
            Length3 = UBound3 - LBound3 + 1
        Else
            Length3 = 1
        End If

        ' The storage is always new, so ReDim alone discards all previous contents.
        Items = New T(Length1 * Length2 * Length3 - 1) {}
    End Sub

    ' for rank > 1 ReDim Preserve can only change upper bounds, but VB doesn't enforce this
    Public Sub ReDimPreserve(ParamArray bounds() As Integer) Implements IVB6Array.ReDimPreserve
        If bounds.Length \ 2 <> Rank Then
            ' error 9: Subscript out of range
            VB6Errors.SubscriptOutOfRange(Nothing)
        End If

        ' save the current object to the saveVar variable
        Dim saveVar As VB6Array(Of T) = Me.Clone()

        ' resize the object
        [ReDim](bounds)

        ' copy previously stored elements
        saveVar.Copy(Me)
    End Sub

    ' implements the IVB6Array interface
    Private Sub ICloneVB6Array_SetValue(value As Object, ParamArray args() As Integer) Implements IVB6Array.SetValue
        Dim tmp As T = value
        If Rank = 1 Then
            Me(args(0)) = tmp
        ElseIf Rank = 2 Then
            Me(args(0), args(1)) = tmp
        Else
            Me(args(0), args(1), args(2)) = tmp
        End If
    End Sub

    ' convert a VB6 array into a .NET array
    ' NOTE: this method ignores the array's lower bounds
    Public Function ToArray() As System.Array
        ' Rank 1 returns the storage array itself, not a copy. Ranks 2 and 3 are copied into new
        ' zero-based arrays.
        If Me.Rank = 1 Then
            Dim retArr() As T = Me.Items
            Return retArr
        ElseIf Me.Rank = 2 Then
            ' VB array declarations take upper bounds, hence the -1.
            Dim retArr(Length1 - 1, Length2 - 1) As T
            For i As Integer = 0 To Length1 - 1
                For j As Integer = 0 To Length2 - 1
                    retArr(i, j) = Me(i + LBound1, j + LBound2)
                Next
            Next
            Return retArr
        Else
            Dim retArr(Length1 - 1, Length2 - 1, Length3 - 1) As T
            For i As Integer = 0 To Length1 - 1
                For j As Integer = 0 To Length2 - 1
                    For k As Integer = 0 To Length3 - 1
                        retArr(i, j, k) = Me(i + LBound1, j + LBound2, k + LBound3)
                    Next
                Next
            Next
            Return retArr
        End If
    End Function

    ' implements the IVB6Array interface
    Private ReadOnly Property IVB6Array_Rank() As Integer Implements IVB6Array.Rank
        Get
            Return Me.Rank
        End Get
    End Property

    Default Public Property Item(index As Integer) As T
        Get
            ' Getters pass reading = True so overriding GetItemIndex can tell reads from writes.
            ' The base versions ignore it.
            Return Items(GetItemIndex(index, True))
        End Get
        Set
            Items(GetItemIndex(index)) = Value
        End Set
    End Property

    Default Public Property Item(index As Integer, index2 As Integer) As T
        Get
            Return Items(GetItemIndex(index, index2, True))
        End Get
        Set
            Items(GetItemIndex(index, index2)) = Value
        End Set
    End Property

    Default Public Property Item(index As Integer, index2 As Integer, index3 As Integer) As T
        Get
            Return Items(GetItemIndex(index, index2, index3, True))
        End Get
        Set
            Items(GetItemIndex(index, index2, index3)) = Value
        End Set
    End Property

End Class
