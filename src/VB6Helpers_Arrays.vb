Partial Public Class VB6Helpers

#Region " Arrays "

#Region " Array "

    Public Shared Function Array(ByVal ParamArray args() As Object) As Object()
      ' DirectCast converts nothing: Array6 must already return an array of a reference type,
      ' otherwise InvalidCastException is thrown.
      Return DirectCast(VB6Methods.Array6(args), Object())
    End Function

#End Region

#Region " Erase (array) "

    ''' <summary>
    ''' Sets the elements of the given dynamic array to zeroes (standard values) or
    ''' releases its space (arrays of objects).
    ''' </summary>
    ''' <remarks>
    ''' Primitive value arrays or belonging to value-like structs are cleared to zero; the original array is altered.
    ''' Object arrays, or arrays containing object arrays, are set to Nothing (null).
    ''' </remarks>
    Public Shared Sub [Erase](Of T)(ByRef arr As T())
      ' Only the caller's variable becomes Nothing; other variables that refer to the same array
      ' still see its elements unchanged.
      arr = Nothing
    End Sub

    ''' <summary>
    ''' Sets the elements of the given dynamic array to zeroes (standard values) or
    ''' releases its space (arrays of objects).
    ''' </summary>
    ''' <remarks>
    ''' Primitive value arrays or belonging to value-like structs are cleared to zero; the original array is altered.
    ''' Object arrays, or arrays containing object arrays, are set to Nothing (null).
    ''' </remarks>
    Public Shared Sub [Erase](Of T)(ByRef arr As T(,))
      ' As in the one-dimensional overload, only the caller's reference is dropped.
      arr = Nothing
    End Sub

    ''' <summary>
    ''' Sets the elements of the given dynamic array to zeroes (standard values) or
    ''' releases its space (arrays of objects).
    ''' </summary>
    ''' <remarks>
    ''' Primitive value arrays or belonging to value-like structs are cleared to zero; the original array is altered.
    ''' Object arrays, or arrays containing object arrays, are set to Nothing (null).
    ''' </remarks>
    Public Shared Sub [Erase](Of T)(ByRef arr As T(,,))
      arr = Nothing
    End Sub

    ''' <summary>
    ''' Sets the elements of the given dynamic array to zeroes (standard values) or
    ''' releases its space (arrays of objects).
    ''' </summary>
    ''' <remarks>
    ''' Primitive value arrays or belonging to value-like structs are cleared to zero; the original array is altered.
    ''' Object arrays, or arrays containing object arrays, are set to Nothing (null).
    ''' </remarks>
    Public Shared Sub [Erase](Of T)(ByRef arr As T(,,,))
      arr = Nothing
    End Sub

    ''' <summary>
    ''' Sets the elements of the given dynamic array to zeroes (standard values) or
    ''' releases its space (arrays of objects).
    ''' </summary>
    ''' <remarks>
    ''' Primitive value arrays or belonging to value-like structs are cleared to zero; the original array is altered.
    ''' Object arrays, or arrays containing object arrays, are set to Nothing (null).
    ''' </remarks>
    Public Shared Sub [Erase](Of T)(ByRef arr As VB6Array(Of T))
      ' The VB6Array wrapper is released the same way: the variable becomes Nothing and the object
      ' itself is left as it is.
      arr = Nothing
    End Sub

    ''' <summary>
    ''' Sets the elements of the given dynamic array to zeroes (standard values) or
    ''' releases its space (arrays of objects).
    ''' </summary>
    Public Shared Sub [Erase](ByRef arr As Object)
      ' Erase6 takes nine more ByRef arguments after arr; these locals fill them, and anything
      ' Erase6 writes back to them is discarded.
      Dim dummy1 As Object = Nothing
      Dim dummy2 As Object = Nothing
      Dim dummy3 As Object = Nothing
      Dim dummy4 As Object = Nothing
      Dim dummy5 As Object = Nothing
      Dim dummy6 As Object = Nothing
      Dim dummy7 As Object = Nothing
      Dim dummy8 As Object = Nothing
      Dim dummy9 As Object = Nothing
      VB6ArrayMethods.Erase6(arr, dummy1, dummy2, dummy3, dummy4, dummy5, dummy6, dummy7, dummy8, dummy9)
    End Sub

#End Region

#Region " ClearArray "

    Public Shared Sub ClearArray(ByRef array As String())
      ' ByRef is forwarded so ClearArray6 can replace the caller's array, not only change its
      ' elements.
      VB6ArrayMethods.ClearArray6(array)
    End Sub

    Public Shared Sub ClearArray(ByRef array As String(,))
      VB6ArrayMethods.ClearArray6(array)
    End Sub

    Public Shared Sub ClearArray(ByRef array As String(,,))
      VB6ArrayMethods.ClearArray6(array)
    End Sub

    Public Shared Sub ClearArray(ByRef array As String(,,,))
      VB6ArrayMethods.ClearArray6(array)
    End Sub

    Public Shared Sub ClearArray(ByRef obj As VB6Variant)
      VB6ArrayMethods.ClearArray6(obj)
    End Sub

    Public Shared Sub ClearArray(ByRef obj As Object)
      ' Object overload for values whose static type is unknown; the String and generic overloads
      ' are picked first when the type is known at compile time.
      VB6ArrayMethods.ClearArray6(obj)
    End Sub

    Public Shared Sub ClearArray(Of T As New)(ByRef array As T())
      ' The New constraint requires T to have a public parameterless constructor, so ClearArray6
      ' is able to create T values.
      VB6ArrayMethods.ClearArray6(Of T)(array)
    End Sub

    Public Shared Sub ClearArray(Of T As New)(ByRef array As T(,))
      VB6ArrayMethods.ClearArray6(Of T)(array)
    End Sub

    Public Shared Sub ClearArray(Of T As New)(ByRef array As T(,,))
      VB6ArrayMethods.ClearArray6(Of T)(array)
    End Sub

    Public Shared Sub ClearArray(Of T As New)(ByRef array As T(,,,))
      VB6ArrayMethods.ClearArray6(Of T)(array)
    End Sub

#End Region

#Region " CloneArray / CloneCollection "

    Public Shared Function CloneArray(ByVal value As Object) As Object
      ' No deepCloning flag here; how deep the copy goes is decided by CloneArray6.
      Return VB6Support.CloneArray6(value)
    End Function

    Public Shared Function CloneArray(Of T)(ByVal arr As T(), Optional ByVal deepCloning As Boolean = False) As T()
      ' deepCloning defaults to False; callers that need the element objects copied as well must
      ' pass True.
      Return VB6Support.CloneArray6(Of T)(arr, deepCloning)
    End Function

    Public Shared Function CloneArray(Of T)(ByVal arr As T(,), Optional ByVal deepCloning As Boolean = False) As T(,)
      Return VB6Support.CloneArray6(Of T)(arr, deepCloning)
    End Function

    Public Shared Function CloneArray(Of T)(ByVal arr As T(,,), Optional ByVal deepCloning As Boolean = False) As T(,,)
      Return VB6Support.CloneArray6(Of T)(arr, deepCloning)
    End Function

    Public Shared Function CloneArray(Of T)(ByVal arr As T(,,,), Optional ByVal deepCloning As Boolean = False) As T(,,,)
      Return VB6Support.CloneArray6(Of T)(arr, deepCloning)
    End Function

    Public Shared Function CloneArray(Of T)(ByVal array As VB6Array(Of T), Optional ByVal deepCloning As Boolean = False) As VB6Array(Of T)
      Return VB6Support.CloneArray6(Of T)(array, deepCloning)
    End Function

    Public Shared Function CloneCollection(ByVal enumerator As IEnumerable) As IEnumerable
      ' Chosen when the argument's static type is IEnumerable; the Object overload below covers
      ' late-bound values.
      Return VB6Support.CloneCollection6(enumerator)
    End Function

    Public Shared Function CloneCollection(ByVal enumerator As Object) As IEnumerable
      Return VB6Support.CloneCollection6(enumerator)
    End Function

#End Region

#Region " CreateArray / InitializeArray / TransposeArray "

    Public Shared Function CreateArray(Of T As New)(ByVal lbound As Integer, ByVal ubound As Integer) As T()
      ' Bounds come as (lower, upper) pairs, one pair per dimension in rank order, passed
      ' unchanged to CreateArray6.
      Return VB6ArrayMethods.CreateArray6(Of T)(lbound, ubound)
    End Function

    Public Shared Function CreateArray(Of T As New)(ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer) As T(,)
      Return VB6ArrayMethods.CreateArray6(Of T)(lbound, ubound, lbound2, ubound2)
    End Function

    Public Shared Function CreateArray(Of T As New)(ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer, ByVal lbound3 As Integer, ByVal ubound3 As Integer) As T(,,)
      Return VB6ArrayMethods.CreateArray6(Of T)(lbound, ubound, lbound2, ubound2, lbound3, ubound3)
    End Function

    Public Shared Function CreateArray(Of T As New)(ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer, ByVal lbound3 As Integer, ByVal ubound3 As Integer, ByVal lbound4 As Integer, ByVal ubound4 As Integer) As T(,,,)
      Return VB6ArrayMethods.CreateArray6(Of T)(lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
    End Function

    Public Shared Sub InitializeArray(Of T As New)(ByRef array As T())
      ' ByRef so InitializeArray6 can store a new array in the caller's variable; the overloads
      ' below also pass an upper bound for each dimension.
      VB6Support.InitializeArray6(Of T)(array)
    End Sub

    Public Shared Sub InitializeArray(Of T As New)(ByRef array As T(,))
      VB6Support.InitializeArray6(Of T)(array)
    End Sub

    Public Shared Sub InitializeArray(Of T As New)(ByRef array As T(,,))
      VB6Support.InitializeArray6(Of T)(array)
    End Sub

    Public Shared Sub InitializeArray(Of T As New)(ByRef array As T(), ByVal ubound As Integer)
      VB6Support.InitializeArray6(Of T)(array, ubound)
    End Sub

    Public Shared Sub InitializeArray(Of T As New)(ByRef array As T(,), ByVal ubound As Integer, ByVal ubound2 As Integer)
      VB6Support.InitializeArray6(Of T)(array, ubound, ubound2)
    End Sub

    Public Shared Sub InitializeArray(Of T As New)(ByRef array As T(,,), ByVal ubound As Integer, ByVal ubound2 As Integer, ByVal ubound3 As Integer)
      VB6Support.InitializeArray6(Of T)(array, ubound, ubound2, ubound3)
    End Sub

    Public Shared Function TransposeArray(Of T)(ByVal arr As T(,)) As T(,)
      ' Rank two and three arrays come back as the same array type; the VB6Array overload returns
      ' IEnumerable instead.
      Return VB6ArrayMethods.TransposeArray6(Of T)(arr)
    End Function

    Public Shared Function TransposeArray(Of T)(ByVal arr As T(,,)) As T(,,)
      Return VB6ArrayMethods.TransposeArray6(Of T)(arr)
    End Function

    Public Shared Function TransposeArray(Of T)(ByVal arr As VB6Array(Of T)) As IEnumerable
      Return VB6ArrayMethods.TransposeArray6(Of T)(arr)
    End Function

#End Region

#Region " LBound / UBound / IsArray "

    Public Shared Function LBound(ByVal arr As Object, Optional ByVal rank As Integer = 1) As Integer
      ' rank counts from 1, as in VB6: 1 is the first dimension.
      Return VB6ArrayMethods.LBound6(arr, rank)
    End Function

    Public Shared Function UBound(ByVal arr As Object, Optional ByVal rank As Integer = 1) As Integer
      Return VB6ArrayMethods.UBound6(arr, rank)
    End Function

    Public Shared Function IsArray(ByVal value As VB6Variant) As Boolean
      ' VB6Variant values bind here rather than to the Object overload, so IsArray6 sees the
      ' wrapper type.
      Return VB6Methods.IsArray6(value)
    End Function

    Public Shared Function IsArray(ByVal value As Object) As Boolean
      Return VB6Methods.IsArray6(value)
    End Function

    Public Shared Function IsArray(Of T)(ByVal array As T()) As Boolean
      ' Typed arrays of rank 1 to 3 bind to these generic overloads; a rank 4 array falls back to
      ' the Object overload.
      Return VB6Methods.IsArray6(Of T)(array)
    End Function

    Public Shared Function IsArray(Of T)(ByVal array As T(,)) As Boolean
      Return VB6Methods.IsArray6(Of T)(array)
    End Function

    Public Shared Function IsArray(Of T)(ByVal array As T(,,)) As Boolean
      Return VB6Methods.IsArray6(Of T)(array)
    End Function

#End Region

#Region " Redim "

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub [Redim](Of T As New)(ByRef array As T(), ByVal lbound As Integer, ByVal ubound As Integer)
      ' ByRef because Redim6 can replace the caller's array; the New constraint lets T values be
      ' constructed.
      VB6ArrayMethods.Redim6(array, lbound, ubound)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub [Redim](Of T As New)(ByRef array As T(,), ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer)
      VB6ArrayMethods.Redim6(array, lbound, ubound, lbound2, ubound2)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub [Redim](Of T As New)(ByRef array As T(,,), ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer, ByVal lbound3 As Integer, ByVal ubound3 As Integer)
      VB6ArrayMethods.Redim6(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub [Redim](Of T As New)(ByRef array As T(,,,), ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer, ByVal lbound3 As Integer, ByVal ubound3 As Integer, ByVal lbound4 As Integer, ByVal ubound4 As Integer)
      VB6ArrayMethods.Redim6(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub [Redim](ByRef obj As Object, ByVal ParamArray bounds() As Integer)
      ' The bounds arrive as one flat Integer array; how they pair up is defined by Redim6.
      VB6ArrayMethods.Redim6(obj, bounds)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub [Redim](Of T)(ByRef array As VB6Array(Of T), ByVal ParamArray bounds() As Integer)
      VB6ArrayMethods.Redim6(array, bounds)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub [Redim](Of T As New)(ByRef array As VB6ArrayNew(Of T), ByVal ParamArray bounds() As Integer)
      VB6ArrayMethods.Redim6(array, bounds)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub [Redim](ByRef obj As VB6Variant, ByVal ParamArray bounds() As Integer)
      VB6ArrayMethods.Redim6(obj, bounds)
    End Sub

#End Region

#Region " RedimPreserve "

    Public Shared Sub RedimPreserve(ByRef obj As Object, ByVal ParamArray bounds() As Integer)
      ' Object overload for late-bound arrays; typed arrays bind to the overloads below.
      VB6ArrayMethods.RedimPreserve6(obj, bounds)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub RedimPreserve(Of T As New)(ByRef array As VB6ArrayNew(Of T), ByVal ParamArray bounds() As Integer)
      VB6ArrayMethods.RedimPreserve6(array, bounds)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim Preserve (VB Dim already creates the array).
    ''' </summary>
    ''' <remarks>
    ''' This methods adds default values to RedimPreserve6.
    ''' If the parameter is an array of objects, uninitialized values are set to Nothing. If the parameter is an array of Structs (value types),
    ''' uninitialized values are set to 0. If the parameters is a string array, uninitialized values are set tot "".
    ''' To repeat the same VB6 behaviour, dimensions can't be avoided.
    ''' </remarks>
    Public Shared Sub RedimPreserve(ByRef array As VB6Variant, ByVal ParamArray bounds() As Integer)
      ' ByRef so RedimPreserve6 can store the resized array back into the caller's VB6Variant.
      VB6ArrayMethods.RedimPreserve6(array, bounds)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub RedimPreserve(Of T)(ByRef array As VB6Array(Of T), ByVal ParamArray bounds() As Integer)
      VB6ArrayMethods.RedimPreserve6(array, bounds)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim Preserve (VB Dim already creates the array). Default values set to "".
    ''' </summary>
    ''' <remarks>
    ''' To repeat the same VB6 behaviour, dimensions can't be avoided.
    ''' The .NET version resizes only the last dimension.
    ''' </remarks>
    Public Shared Sub RedimPreserve(ByRef array As String(), ByVal lbound As Integer, ByVal ubound As Integer)

      ' Check Array bounds.
      VB6ArrayMethods.CheckArrayBounds(New Integer() {lbound, ubound})

      ' Save array pre-redim.
      If (array IsNot Nothing) Then
        ' From here on lbound means the first new slot, not a lower bound: an existing 0..4 array
        ' turns it into 5. When the array is Nothing, lbound keeps the value passed in and the
        ' slots below it stay Nothing.
        lbound = array.GetUpperBound(0) + 1
      End If

      ' Resize array.
      ReDim Preserve array(ubound)

      ' Default uninitialized values to ""
      Dim i As Integer
      ' ReDim Preserve has made the array zero-based, 0..ubound, whatever lbound was. Example: old
      ' 0..4 with ubound 7 fills 5..7 with ""; with ubound 3 the array shrinks and this loop
      ' doesn't run.
      For i = lbound To ubound
        array(i) = ""
      Next
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub RedimPreserve(Of T As New)(ByRef array() As T, ByVal lbound As Integer, ByVal ubound As Integer)
      ' The generic overloads leave default values to RedimPreserve6; only the String overloads
      ' fill "" themselves.
      VB6ArrayMethods.RedimPreserve6(array, lbound, ubound)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim Preserve (VB Dim already creates the array). Default values set to "".
    ''' </summary>
    ''' <remarks>
    ''' To repeat the same VB6 behaviour, dimensions can't be avoided.
    ''' The .NET version resizes only the last dimension.
    ''' </remarks>
    Public Shared Sub RedimPreserve(ByRef array As String(,), ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer)

      ' Check Array bounds.
      VB6ArrayMethods.CheckArrayBounds(New Integer() {lbound, ubound, lbound2, ubound2})

      ' If again, array has two levels.
      If (array IsNot Nothing AndAlso
        array.GetUpperBound(0) <> ubound) Then

        ' VB6 limitation.
        VB6Errors.SubscriptOutOfRange(Nothing)
      End If

      ' Save array pre-redim.
      If (array IsNot Nothing) Then
        ' Only the last dimension may change, because ReDim Preserve can't resize the others; the
        ' check above raises SubscriptOutOfRange otherwise. New columns start after the old upper
        ' bound: old (0..3, 0..2) with ubound2 5 gives lbound2 3.
        lbound2 = array.GetUpperBound(1) + 1
      End If

      ' Resize array.
      ReDim Preserve array(ubound, ubound2)

      ' Default uninitialized values to ""
      Dim i As Integer
      ' Every row from lbound gets the added columns filled; existing columns keep their values.
      For i = lbound To ubound
        Dim j As Integer
        For j = lbound2 To ubound2
          array(i, j) = ""
        Next
      Next
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub RedimPreserve(Of T As New)(ByRef array As T(,), ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer)
      VB6ArrayMethods.RedimPreserve6(array, lbound, ubound, lbound2, ubound2)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim Preserve (VB Dim already creates the array). Default values set to "".
    ''' </summary>
    ''' <remarks>
    ''' To repeat the same VB6 behaviour, dimensions can't be avoided.
    ''' The .NET version resizes only the last dimension.
    ''' </remarks>
    Public Shared Sub RedimPreserve(ByRef array As String(,,), ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer, ByVal lbound3 As Integer, ByVal ubound3 As Integer)

      ' Check Array bounds.
      VB6ArrayMethods.CheckArrayBounds(New Integer() {lbound, ubound, lbound2, ubound2, lbound3, ubound3})

      ' If again, array has three levels.
      If (array IsNot Nothing AndAlso
        (array.GetUpperBound(0) <> ubound OrElse
         array.GetUpperBound(1) <> ubound2)) Then

        ' VB6 limitation.
        VB6Errors.SubscriptOutOfRange(Nothing)
      End If

      ' Save array pre-redim.
      If (array IsNot Nothing) Then
        ' Dimensions one and two were checked to be unchanged; an old third upper bound of 4 makes
        ' lbound3 5.
        lbound3 = array.GetUpperBound(2) + 1
      End If

      ' Resize array.
      ReDim Preserve array(ubound, ubound2, ubound3)

      ' Default uninitialized values to ""
      Dim i As Integer
      ' Only the added third-dimension slots are filled, across every (i, j) pair.
      For i = lbound To ubound
        Dim j As Integer
        For j = lbound2 To ubound2
          Dim k As Integer
          For k = lbound3 To ubound3
            array(i, j, k) = ""
          Next
        Next
      Next
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub RedimPreserve(Of T As New)(ByRef array As T(,,), ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer, ByVal lbound3 As Integer, ByVal ubound3 As Integer)
      VB6ArrayMethods.RedimPreserve6(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3)
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim Preserve (VB Dim already creates the array). Default values set to "".
    ''' </summary>
    ''' <remarks>
    ''' To repeat the same VB6 behaviour, dimensions can't be avoided.
    ''' The .NET version resizes only the last dimension.
    ''' </remarks>
    Public Shared Sub RedimPreserve(ByRef array As String(,,,), ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer, ByVal lbound3 As Integer, ByVal ubound3 As Integer, ByVal lbound4 As Integer, ByVal ubound4 As Integer)

      ' Check Array bounds.
      VB6ArrayMethods.CheckArrayBounds(New Integer() {lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4})

      ' If again, array has four levels.
      If (array IsNot Nothing AndAlso
        (array.GetUpperBound(0) <> ubound OrElse
         array.GetUpperBound(1) <> ubound2 OrElse
         array.GetUpperBound(2) <> ubound3)) Then

        ' VB6 limitation.
        VB6Errors.SubscriptOutOfRange(Nothing)
      End If

      ' Save array pre-redim.
      If (array IsNot Nothing) Then
        ' Dimensions one to three were checked to be unchanged; lbound4 becomes the old fourth
        ' upper bound plus 1.
        lbound4 = array.GetUpperBound(3) + 1
      End If

      ' Resize array.
      ReDim Preserve array(ubound, ubound2, ubound3, ubound4)

      ' Default uninitialized values to ""
      Dim i As Integer
      ' Fills only the added slots of the fourth dimension; earlier values stay.
      For i = lbound To ubound
        Dim j As Integer
        For j = lbound2 To ubound2
          Dim k As Integer
          For k = lbound3 To ubound3
            Dim l As Integer
            For l = lbound4 To ubound4
              array(i, j, k, l) = ""
            Next
          Next
        Next
      Next
    End Sub

    ''' <summary>
    ''' Works like VB6 Redim (VB Dim already creates the array).
    ''' </summary>
    Public Shared Sub RedimPreserve(Of T As New)(ByRef array As T(,,,), ByVal lbound As Integer, ByVal ubound As Integer, ByVal lbound2 As Integer, ByVal ubound2 As Integer, ByVal lbound3 As Integer, ByVal ubound3 As Integer, ByVal lbound4 As Integer, ByVal ubound4 As Integer)
      ' As with the other generic overloads, default values are left to RedimPreserve6.
      VB6ArrayMethods.RedimPreserve6(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
    End Sub

#End Region

#End Region

  End Class
