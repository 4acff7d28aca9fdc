' Emulates the VB6 array statements Erase, ReDim and ReDim Preserve, the LBound and UBound
' functions, and array clearing and transposing. It works on plain .NET arrays, on the VB6Array
' and VB6ArrayNew wrappers, and on arrays held inside VB6Variant values. CreateArray, CreateArray6
' and the typed Redim6 and RedimPreserve6 overloads pass their (lower, upper) bound pairs through
' CheckArrayBounds, which accepts only zero lower bounds, so the arrays they build are zero-based.
' Typed creation allocates with ReDim or CreateArray6 and then runs InitializeSubArray, which
' hands each slot to Functions.CreateInitializeUDT. Untyped creation goes through CreateArray,
' which copies the element type from the old array. Variant overloads unwrap Value, dispatch to
' the Object overload, and write back a new VB6Variant through the ByRef parameter, so the
' caller's variable is replaced rather than changed in place.
Option Explicit On
Option Strict Off

Imports System.Runtime.InteropServices


''' <summary>
''' Provide methods to emulate VB6 statements and  functions
''' specific for arrays that are not part of the VB6 library
''' </summary>
''' <remarks></remarks>
Public Module VB6ArrayMethods


    ''' <summary>
    ''' Validates bound pairs laid out as (lower, upper, lower2, upper2, ...). Callers size their
    ''' arrays from the upper bounds alone, so each lower bound must be zero. For example (0, 5, 0,
    ''' 3) passes, while (0, 5, 1, 3) fails on index 2 with the lower-bound message. Upper bounds
    ''' are not checked here.
    ''' </summary>
    Friend Sub CheckArrayBounds(ParamArray bounds As Integer())

        ' An odd count leaves the last dimension without an upper bound, so it is rejected before
        ' any pairing is done.
        If bounds.Length Mod 2 <> 0 Then
            Throw New ArgumentException("Even number of array bounds is required")
        End If
        ' Only even indices, which hold the lower bounds, are examined; the odd-indexed upper
        ' bounds are left to the caller.
        For i As Integer = 0 To bounds.Length - 1 Step 2
            If bounds(i) <> 0 Then
                Throw New ArgumentException("Lower array bounds can only be zero")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clear a one-dimensional string array
    ''' </summary>
    ''' <param name="array"></param>
    ''' <remarks></remarks>
    Public Sub ClearArray6(ByRef array As String())

        ' Replaces the caller's array with a fresh one that has the same upper bound, so every
        ' element reads Nothing. Other references to the old array still see the old strings. The
        ' array must not be Nothing, because GetUpperBound is called on it.
        array = New String(array.GetUpperBound(0)) {}
    End Sub

    ''' <summary>
    ''' Clear a two-dimensional string array
    ''' </summary>
    ''' <param name="array"></param>
    ''' <remarks></remarks>
    Public Sub ClearArray6(ByRef array As String(,))

        ' Same replacement as the one-dimensional version, keeping both upper bounds. An array
        ' with upper bounds 2 and 3 becomes a new 3x4 array of Nothing.
        array = New String(array.GetUpperBound(0), array.GetUpperBound(1)) {}
    End Sub

    ''' <summary>
    ''' Clear the array stored in a variant
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <remarks></remarks>
    Public Sub ClearArray6(ByRef obj As VB6Variant)

        ' Only a variant holding an array can be cleared; anything else goes to the type mismatch
        ' report in VB6Errors.
        If Not obj.IsArray Then
            VB6Errors.TypeMismatch(Nothing)
        End If
        ' Copying the value into an Object local makes the call match the Object overload, which
        ' handles both .NET arrays and IVB6Array wrappers.
        Dim tmp As Object = obj.Value
        ClearArray6(tmp)
        ' The cleared array is wrapped in a new VB6Variant and written back through the ByRef
        ' parameter.
        obj = New VB6Variant(tmp)
    End Sub

    ''' <summary>
    ''' Clear any kind of array
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <remarks></remarks>
    Public Sub ClearArray6(ByRef obj As Object)

        ' Clears in place: Array.Clear resets every element to its type's default (0, Nothing or
        ' False) without allocating. Unlike the typed overloads, elements whose type needs
        ' initialization receive no fresh instances here.
        Dim arr As System.Array = TryCast(obj, System.Array)
        If arr IsNot Nothing Then
            System.Array.Clear(arr, 0, arr.Length)
            Exit Sub
        End If
        ' Wrapper arrays clear themselves through IVB6Array.Clear, and the reference in obj stays
        ' the same.
        If TypeOf obj Is IVB6Array Then
            DirectCast(obj, IVB6Array).Clear()
            Exit Sub
        End If
        ' A variant is handed to the VB6Variant overload, which rewraps it. Assigning tmp back to
        ' obj makes the new variant visible to the caller.
        If TypeOf obj Is VB6Variant Then
            Dim tmp As VB6Variant = DirectCast(obj, VB6Variant)
            ClearArray6(tmp)
            obj = tmp
            Exit Sub
        End If
        ' Any other value, including Nothing (both the TryCast and the TypeOf tests fail for it),
        ' reaches the type mismatch report.
        VB6Errors.TypeMismatch(Nothing)
    End Sub

    ''' <summary>
    ''' Clear a one-dimensional array
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <remarks></remarks>
    Public Sub ClearArray6(Of T As New)(ByRef array As T())

        ' Fixed-length strings and UDTs that need initialization must have every element built, so
        ' they go through CreateArray6, which runs InitializeSubArray. Other types get a plain new
        ' array whose elements start at their defaults. An array with upper bound 4 still yields
        ' five elements, indices 0 to 4.
        If Functions.IsFixedStringType(GetType(T)) OrElse Functions.IsUdtTypeRequiringInitialization(GetType(T)) Then
            ' The existing upper bound is passed as a (0, upper) pair so that CheckArrayBounds
            ' inside CreateArray6 accepts it.
            array = CreateArray6(Of T)(0, array.GetUpperBound(0))
            Exit Sub
        End If
        array = New T(array.GetUpperBound(0)) {}
    End Sub

    ''' <summary>
    ''' Clear a three-dimensional string array
    ''' </summary>
    ''' <param name="array"></param>
    ''' <remarks></remarks>
    Public Sub ClearArray6(ByRef array As String(,,))

        ' Keeps all three upper bounds; each element of the new array is Nothing.
        array = New String(array.GetUpperBound(0), array.GetUpperBound(1), array.GetUpperBound(2)) {}
    End Sub

    ''' <summary>
    ''' Clear a three-dimensional array
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <remarks></remarks>
    Public Sub ClearArray6(Of T As New)(ByRef array As T(,,))

        ' Same split as the one-dimensional generic overload, with each dimension passed to
        ' CreateArray6 as a (0, upper) pair.
        If Functions.IsFixedStringType(GetType(T)) OrElse Functions.IsUdtTypeRequiringInitialization(GetType(T)) Then
            array = CreateArray6(Of T)(0, array.GetUpperBound(0), 0, array.GetUpperBound(1), 0, array.GetUpperBound(2))
            Exit Sub
        End If
        array = New T(array.GetUpperBound(0), array.GetUpperBound(1), array.GetUpperBound(2)) {}
    End Sub

    ''' <summary>
    ''' Clear a four-dimensional string array
    ''' </summary>
    ''' <param name="array"></param>
    ''' <remarks></remarks>
    Public Sub ClearArray6(ByRef array As String(,,,))

        ' All four upper bounds are copied into the new array, whose elements are all Nothing.
        array = New String(array.GetUpperBound(0), array.GetUpperBound(1), array.GetUpperBound(2), array.GetUpperBound(3)) {}
    End Sub

    ''' <summary>
    ''' Clear a two-dimensional array
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <remarks></remarks>
    Public Sub ClearArray6(Of T As New)(ByRef array As T(,))

        ' The bounds are passed as (0, ub0, 0, ub1), the pair layout CheckArrayBounds expects.
        If Functions.IsFixedStringType(GetType(T)) OrElse Functions.IsUdtTypeRequiringInitialization(GetType(T)) Then
            array = CreateArray6(Of T)(0, array.GetUpperBound(0), 0, array.GetUpperBound(1))
            Exit Sub
        End If
        array = New T(array.GetUpperBound(0), array.GetUpperBound(1)) {}
    End Sub

    ''' <summary>
    ''' Clear a four-dimensional array
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <remarks></remarks>
    Public Sub ClearArray6(Of T As New)(ByRef array As T(,,,))

        ' Four (0, upper) pairs feed the four-dimensional CreateArray6, which initializes every
        ' slot.
        If Functions.IsFixedStringType(GetType(T)) OrElse Functions.IsUdtTypeRequiringInitialization(GetType(T)) Then
            array = CreateArray6(Of T)(0, array.GetUpperBound(0), 0, array.GetUpperBound(1), 0, array.GetUpperBound(2), 0, array.GetUpperBound(3))
            Exit Sub
        End If
        array = New T(array.GetUpperBound(0), array.GetUpperBound(1), array.GetUpperBound(2), array.GetUpperBound(3)) {}
    End Sub

    ''' <summary>
    ''' Builds an untyped zero-based array for the Object overloads of Redim6 and RedimPreserve6.
    ''' Lengths come from the upper bounds plus one, so bounds (0, 4, 0, 2) give lengths {5, 3}. The
    ''' element type comes from oldArr when oldArr is a .NET array; otherwise Object is used.
    ''' Elements keep their defaults and are never initialized through CreateInitializeUDT.
    ''' </summary>
    Private Function CreateArray(ByVal oldArr As Object, ByVal bounds As Integer()) As System.Array

        CheckArrayBounds(bounds)
        ' One length per bound pair: bounds.Length \ 2 - 1 is the last dimension index, so four
        ' bounds give a two-slot lengths array.
        Dim lengths(bounds.Length \ 2 - 1) As Integer
        Dim elementType As Type
        ' Odd indices hold the upper bounds, and i \ 2 maps bounds index 1 to dimension 0 and
        ' index 3 to dimension 1.
        For i As Integer = 1 To bounds.Length - 1 Step 2
            lengths(i \ 2) = bounds(i) + 1
        Next
        elementType = GetType(Object)
        ' A Nothing or non-array argument leaves the element type as Object, so the result is then
        ' an Object array.
        If oldArr IsNot Nothing AndAlso oldArr.GetType().IsArray Then
            elementType = oldArr.GetType().GetElementType()
        End If
        ' CreateInstance with only a lengths array gives zero lower bounds in every dimension,
        ' matching what CheckArrayBounds enforces.
        Return System.Array.CreateInstance(elementType, lengths)
    End Function

    ''' <summary>
    ''' Create a one-dimensional array with initialized elements
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateArray6(Of T)(ByVal lbound As Integer, ByVal ubound As Integer) As T()

        ' Allocates ubound + 1 slots and initializes all of them, so (0, 3) gives indices 0 to 3.
        ' A nonzero lbound throws from CheckArrayBounds before anything is allocated.
        CheckArrayBounds(lbound, ubound)
        Dim result(ubound) As T
        InitializeSubArray(Of T)(result, lbound, ubound)
        Return result
    End Function

    ''' <summary>
    ''' Create a two-dimensional array with initialized elements
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <param name="lbound2"></param>
    ''' <param name="ubound2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateArray6(Of T)(ByVal lbound As Integer, ByVal ubound As Integer, _
                             ByVal lbound2 As Integer, ByVal ubound2 As Integer) As T(,)

        ' (0, 1, 0, 2) gives a 2x3 array whose six slots each pass through InitializeSubArray.
        CheckArrayBounds(lbound, ubound, lbound2, ubound2)
        Dim result(ubound, ubound2) As T
        InitializeSubArray(Of T)(result, lbound, ubound, lbound2, ubound2)
        Return result
    End Function

    ''' <summary>
    ''' Create a three-dimensional array with initialized elements
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <param name="lbound2"></param>
    ''' <param name="ubound2"></param>
    ''' <param name="lbound3"></param>
    ''' <param name="ubound3"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateArray6(Of T)(ByVal lbound As Integer, ByVal ubound As Integer, _
                             ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                             ByVal lbound3 As Integer, ByVal ubound3 As Integer) As T(,,)

        ' Same pattern for three dimensions: validate, allocate from the upper bounds, then
        ' initialize every slot.
        CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3)
        Dim result(ubound, ubound2, ubound3) As T
        InitializeSubArray(Of T)(result, lbound, ubound, lbound2, ubound2, lbound3, ubound3)
        Return result
    End Function

    ''' <summary>
    ''' Create a four-dimensional array with initialized elements
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <param name="lbound2"></param>
    ''' <param name="ubound2"></param>
    ''' <param name="lbound3"></param>
    ''' <param name="ubound3"></param>
    ''' <param name="lbound4"></param>
    ''' <param name="ubound4"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateArray6(Of T)(ByVal lbound As Integer, ByVal ubound As Integer, _
                             ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                             ByVal lbound3 As Integer, ByVal ubound3 As Integer, _
                             ByVal lbound4 As Integer, ByVal ubound4 As Integer) As T(,,,)

        ' Same pattern for four dimensions; for T that needs initialization, the slot count is the
        ' product of all four (upper + 1) values.
        CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
        Dim result(ubound, ubound2, ubound3, ubound4) As T
        InitializeSubArray(Of T)(result, lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
        Return result
    End Function

    ''' <summary>
    ''' Emulate VB6 Erase statement
    ''' </summary>
    ''' <param name="arr1"></param>
    ''' <param name="arr2"></param>
    ''' <param name="arr3"></param>
    ''' <param name="arr4"></param>
    ''' <param name="arr5"></param>
    ''' <param name="arr6"></param>
    ''' <param name="arr7"></param>
    ''' <param name="arr8"></param>
    ''' <param name="arr9"></param>
    ''' <param name="arr10"></param>
    ''' <remarks></remarks>
    Public Sub Erase6(ByRef arr1 As Object, Optional ByRef arr2 As Object = Nothing, _
        Optional ByRef arr3 As Object = Nothing, Optional ByRef arr4 As Object = Nothing, _
        Optional ByRef arr5 As Object = Nothing, Optional ByRef arr6 As Object = Nothing, _
        Optional ByRef arr7 As Object = Nothing, Optional ByRef arr8 As Object = Nothing, _
        Optional ByRef arr9 As Object = Nothing, Optional ByRef arr10 As Object = Nothing)

        ' Each of the ten slots goes through EraseArray, and omitted optional arguments arrive as
        ' Nothing, which EraseArray skips. Because every parameter is ByRef, it is the caller's
        ' variables that are set to Nothing.
        EraseArray(arr1)
        EraseArray(arr2)
        EraseArray(arr3)
        EraseArray(arr4)
        EraseArray(arr5)
        EraseArray(arr6)
        EraseArray(arr7)
        EraseArray(arr8)
        EraseArray(arr9)
        EraseArray(arr10)
    End Sub

    ''' <summary>
    ''' Erases one argument. Plain arrays and wrapper arrays are dropped by setting the reference to
    ''' Nothing. A variant keeps its wrapper and VarType but loses its array value. Unsupported
    ''' types go to the type mismatch report.
    ''' </summary>
    Private Sub EraseArray(ByRef arr As Object)

        If arr Is Nothing Then
            Exit Sub
        ElseIf TypeOf arr Is System.Array Then
            ' erase actual array
            arr = Nothing
        ElseIf TypeOf arr Is IVB6Array Then
            ' VB6Array objects and VB6ArrayNew 
            arr = Nothing
        ElseIf TypeOf arr Is VB6Variant Then
            ' arrays in variants are just an array
            Dim [variant] As VB6Variant = DirectCast(arr, VB6Variant)
            ' The inner value is erased by the same routine, so a variant holding another variant
            ' is unwrapped level by level.
            Dim tmp As Object = [variant].Value
            EraseArray(tmp)
            ' The old VarType is passed on, so the variant still describes an array of the same
            ' element type. The variant overload of Redim6 reads that VarType when the value is
            ' Nothing.
            arr = New VB6Variant(tmp, [variant].VarType)
        Else
            VB6Errors.TypeMismatch(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Calls Functions.CreateInitializeUDT for each element from lbound to ubound inclusive. The
    ''' element is passed ByRef so the helper can store a new instance in the slot, and requiresInit
    ''' is computed once per call rather than once per element. A range with lbound above ubound, as
    ''' produced by a shrinking RedimPreserve6, runs no iterations.
    ''' </summary>
    Friend Sub InitializeSubArray(Of T)(ByRef array As T(), ByVal lbound As Integer, ByVal ubound As Integer)

        Dim requiresInit As Boolean = Functions.IsUdtTypeRequiringInitialization(GetType(T))
        For i As Integer = lbound To ubound
            Functions.CreateInitializeUDT(Of T)(array(i), requiresInit)
        Next
    End Sub

    ''' <summary>
    ''' Initializes the block lbound..ubound by lbound2..ubound2. RedimPreserve6 passes the full
    ''' first range and only the newly added columns as the second range.
    ''' </summary>
    Friend Sub InitializeSubArray(Of T)(ByRef array As T(,), ByVal lbound As Integer, ByVal ubound As Integer, _
                             ByVal lbound2 As Integer, ByVal ubound2 As Integer)

        Dim requiresInit As Boolean = Functions.IsUdtTypeRequiringInitialization(GetType(T))
        For i As Integer = lbound To ubound
            For j As Integer = lbound2 To ubound2
                Functions.CreateInitializeUDT(Of T)(array(i, j), requiresInit)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Three nested loops cover the block; RedimPreserve6 narrows only the third range, to the
    ''' appended planes.
    ''' </summary>
    Friend Sub InitializeSubArray(Of T)(ByRef array As T(,,), ByVal lbound As Integer, ByVal ubound As Integer, _
                             ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                             ByVal lbound3 As Integer, ByVal ubound3 As Integer)

        Dim requiresInit As Boolean = Functions.IsUdtTypeRequiringInitialization(GetType(T))
        For i As Integer = lbound To ubound
            For j As Integer = lbound2 To ubound2
                For k As Integer = lbound3 To ubound3
                    Functions.CreateInitializeUDT(Of T)(array(i, j, k), requiresInit)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Four nested loops cover the block, with the last range narrowed by RedimPreserve6 to the
    ''' newly added slice.
    ''' </summary>
    Friend Sub InitializeSubArray(Of T)(ByRef array As T(,,,), ByVal lbound As Integer, ByVal ubound As Integer, _
                             ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                             ByVal lbound3 As Integer, ByVal ubound3 As Integer, _
                             ByVal lbound4 As Integer, ByVal ubound4 As Integer)

        Dim requiresInit As Boolean = Functions.IsUdtTypeRequiringInitialization(GetType(T))
        For i As Integer = lbound To ubound
            For j As Integer = lbound2 To ubound2
                For k As Integer = lbound3 To ubound3
                    For l As Integer = lbound4 To ubound4
                        Functions.CreateInitializeUDT(Of T)(array(i, j, k, l), requiresInit)
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Emulate VB6 Redim statement for variants
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Redim6(ByRef obj As VB6Variant, ByVal ParamArray bounds As Integer())

        ' Redimensions the array inside a variant, discarding its contents. A non-array variant
        ' starts from an empty VB6Variant array, so the new array holds variants. An array variant
        ' whose value is Nothing gets a one-element placeholder whose element type comes from
        ' VarType. The Object overload of Redim6 then builds the final array through CreateArray.
        ' For VarType Integer Or Array with bounds (0, 9), the placeholder is Integer(0) and the
        ' result is a ten-element Integer array.
        Dim tmp As Object = obj.Value
        If Not obj.IsArray Then
            tmp = New VB6Variant() {}
        ElseIf tmp Is Nothing Then
            ' if the variant contains a NULL value or a string array (which is null by construction)
            ' then forcibly create a 1-element array whose type is indicated by the variant
            If bounds.Length = 2 Then
                ' it's a vector
                Select Case obj.VarType And Not VariantType.Array
                    ' The Array flag is masked off, so each case matches the bare element type. A
                    ' VarType with no matching case leaves tmp Nothing.
                    Case VariantType.Short
                        tmp = New Short(0) {}
                    Case VariantType.Integer
                        tmp = New Integer(0) {}
                    Case VariantType.Single
                        tmp = New Single(0) {}
                    Case VariantType.Double
                        tmp = New Double(0) {}
                    Case VariantType.Currency
                        tmp = New Decimal(0) {}
                    Case VariantType.Date
                        tmp = New Date(0) {}
                    Case VariantType.String
                        tmp = New String(0) {}
                    Case VariantType.Object
                        tmp = New Object(0) {}
                    Case VariantType.Boolean
                        tmp = New Boolean(0) {}
                    Case VariantType.Variant
                        tmp = New VB6Variant(0) {}
                    Case VariantType.Byte
                        tmp = New Byte(0) {}
                    Case VariantType.Char
                        tmp = New Char(0) {}
                    Case VariantType.Long
                        tmp = New Long(0) {}
                End Select
            ElseIf bounds.Length = 4 Then
                ' 2 dimensions 
                Select Case obj.VarType And Not VariantType.Array
                    ' Same mapping for two dimensions. CreateArray reads only the element type, so
                    ' the placeholder's rank and size do not shape the result.
                    Case VariantType.Short
                        tmp = New Short(0, 0) {}
                    Case VariantType.Integer
                        tmp = New Integer(0, 0) {}
                    Case VariantType.Single
                        tmp = New Single(0, 0) {}
                    Case VariantType.Double
                        tmp = New Double(0, 0) {}
                    Case VariantType.Currency
                        tmp = New Decimal(0, 0) {}
                    Case VariantType.Date
                        tmp = New Date(0, 0) {}
                    Case VariantType.String
                        tmp = New String(0, 0) {}
                    Case VariantType.Object
                        tmp = New Object(0, 0) {}
                    Case VariantType.Boolean
                        tmp = New Boolean(0, 0) {}
                    Case VariantType.Variant
                        tmp = New VB6Variant(0, 0) {}
                    Case VariantType.Byte
                        tmp = New Byte(0, 0) {}
                    Case VariantType.Char
                        tmp = New Char(0, 0) {}
                    Case VariantType.Long
                        tmp = New Long(0, 0) {}
                End Select
            ElseIf bounds.Length = 6 Then
                ' 3 dimensions 
                Select Case obj.VarType And Not VariantType.Array
                    ' Three-dimensional placeholders follow the same VarType-to-type mapping.
                    Case VariantType.Short
                        tmp = New Short(0, 0, 0) {}
                    Case VariantType.Integer
                        tmp = New Integer(0, 0, 0) {}
                    Case VariantType.Single
                        tmp = New Single(0, 0, 0) {}
                    Case VariantType.Double
                        tmp = New Double(0, 0, 0) {}
                    Case VariantType.Currency
                        tmp = New Decimal(0, 0, 0) {}
                    Case VariantType.Date
                        tmp = New Date(0, 0, 0) {}
                    Case VariantType.String
                        tmp = New String(0, 0, 0) {}
                    Case VariantType.Object
                        tmp = New Object(0, 0, 0) {}
                    Case VariantType.Boolean
                        tmp = New Boolean(0, 0, 0) {}
                    Case VariantType.Variant
                        tmp = New VB6Variant(0, 0, 0) {}
                    Case VariantType.Byte
                        tmp = New Byte(0, 0, 0) {}
                    Case VariantType.Char
                        tmp = New Char(0, 0, 0) {}
                    Case VariantType.Long
                        tmp = New Long(0, 0, 0) {}
                End Select
            ElseIf bounds.Length = 8 Then
                ' 4 dimensions 
                Select Case obj.VarType And Not VariantType.Array
                    ' Four-dimensional placeholders follow the same mapping; a bound count other
                    ' than 2, 4, 6 or 8 matches none of these branches.
                    Case VariantType.Short
                        tmp = New Short(0, 0, 0, 0) {}
                    Case VariantType.Integer
                        tmp = New Integer(0, 0, 0, 0) {}
                    Case VariantType.Single
                        tmp = New Single(0, 0, 0, 0) {}
                    Case VariantType.Double
                        tmp = New Double(0, 0, 0, 0) {}
                    Case VariantType.Currency
                        tmp = New Decimal(0, 0, 0, 0) {}
                    Case VariantType.Date
                        tmp = New Date(0, 0, 0, 0) {}
                    Case VariantType.String
                        tmp = New String(0, 0, 0, 0) {}
                    Case VariantType.Object
                        tmp = New Object(0, 0, 0, 0) {}
                    Case VariantType.Boolean
                        tmp = New Boolean(0, 0, 0, 0) {}
                    Case VariantType.Variant
                        tmp = New VB6Variant(0, 0, 0, 0) {}
                    Case VariantType.Byte
                        tmp = New Byte(0, 0, 0, 0) {}
                    Case VariantType.Char
                        tmp = New Char(0, 0, 0, 0) {}
                    Case VariantType.Long
                        tmp = New Long(0, 0, 0, 0) {}
                End Select
            End If
        End If

        ' Reached only when the value was Nothing and either VarType matched no case or the bound
        ' count was not 2, 4, 6 or 8.
        If tmp Is Nothing Then
            Throw New ArgumentException("Unable to detect the array type")
        End If
        ' tmp is declared Object, so this matches the Object overload, which replaces tmp with the
        ' newly created array.
        Redim6(tmp, bounds)
        ' The new array is wrapped without an explicit VarType and written back to the caller's
        ' variant.
        obj = New VB6Variant(tmp)
    End Sub

    ''' <summary>
    ''' Redim6 method for VB6Array objects
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Public Sub Redim6(Of T)(ByRef array As VB6Array(Of T), ByVal ParamArray bounds() As Integer)

        ' Discards the old wrapper and builds a new one from the raw bound pairs; any checking of
        ' those bounds happens in the VB6Array constructor.
        array = New VB6Array(Of T)(bounds)
    End Sub

    ''' <summary>
    ''' Redim6 method for other kinds of array
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Public Sub Redim6(ByRef obj As Object, ByVal ParamArray bounds() As Integer)

        ' Old contents are discarded; only obj's element type carries over, through CreateArray.
        obj = CreateArray(obj, bounds)
    End Sub

    ''' <summary>
    ''' Redim6 method for VB6ArrayNew objects
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Public Sub Redim6(Of T As New)(ByRef array As VB6ArrayNew(Of T), ByVal ParamArray bounds As Integer())

        ' Same as the VB6Array overload, with the VB6ArrayNew constructor receiving the bound
        ' pairs.
        array = New VB6ArrayNew(Of T)(bounds)
    End Sub

    ''' <summary>
    ''' Redim6, single dimension
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <remarks></remarks>
    Public Sub Redim6(Of T As New)(ByRef array() As T, ByVal lbound As Integer, ByVal ubound As Integer)

        ' Plain ReDim discards the old elements, and then every slot of the new array goes through
        ' InitializeSubArray.
        CheckArrayBounds(lbound, ubound)

        ReDim array(ubound)
        InitializeSubArray(array, lbound, ubound)
    End Sub

    ''' <summary>
    ''' Redim6, two dimensions
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <param name="lbound2"></param>
    ''' <param name="ubound2"></param>
    ''' <remarks></remarks>
    Public Sub Redim6(Of T As New)(ByRef array(,) As T, ByVal lbound As Integer, ByVal ubound As Integer, _
                             ByVal lbound2 As Integer, ByVal ubound2 As Integer)
        ' Both dimensions are reallocated from their upper bounds, and the whole new block is
        ' initialized.
        CheckArrayBounds(lbound, ubound, lbound2, ubound2)

        ReDim array(ubound, ubound2)
        InitializeSubArray(array, lbound, ubound, lbound2, ubound2)
    End Sub

    ''' <summary>
    ''' Redim6, three dimensions
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <param name="lbound2"></param>
    ''' <param name="ubound2"></param>
    ''' <param name="lbound3"></param>
    ''' <param name="ubound3"></param>
    ''' <remarks></remarks>
    Public Sub Redim6(Of T As New)(ByRef array(,,) As T, ByVal lbound As Integer, ByVal ubound As Integer, _
                             ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                             ByVal lbound3 As Integer, ByVal ubound3 As Integer)
        ' Three-dimensional ReDim: validate, reallocate, then initialize every slot.
        CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3)

        ReDim array(ubound, ubound2, ubound3)
        InitializeSubArray(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3)
    End Sub

    ''' <summary>
    ''' Redim6, four dimensions
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <param name="lbound2"></param>
    ''' <param name="ubound2"></param>
    ''' <param name="lbound3"></param>
    ''' <param name="ubound3"></param>
    ''' <param name="lbound4"></param>
    ''' <param name="ubound4"></param>
    ''' <remarks></remarks>
    Public Sub Redim6(Of T As New)(ByRef array(,,,) As T, ByVal lbound As Integer, ByVal ubound As Integer, _
                             ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                             ByVal lbound3 As Integer, ByVal ubound3 As Integer, _
                             ByVal lbound4 As Integer, ByVal ubound4 As Integer)
        ' Four-dimensional ReDim follows the same validate, reallocate and initialize order.
        CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)

        ReDim array(ubound, ubound2, ubound3, ubound4)
        InitializeSubArray(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
    End Sub

    ''' <summary>
    ''' Redim Preserve6 for variants
    ''' </summary>
    ''' <param name="array"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Public Sub RedimPreserve6(ByRef array As VB6Variant, ByVal ParamArray bounds() As Integer)

        ' Like the Redim6 overload for variants, except that a Nothing value is replaced by a
        ' VB6Variant placeholder of the rank given by bounds.Length, so the preserved array holds
        ' variants. Bound counts other than 2, 4, 6 or 8 leave tmp Nothing, which the Object
        ' overload reports as a type mismatch.
        Dim tmp As Object = array.Value

        If tmp Is Nothing Then
            Select Case bounds.Length
                Case 2
                    tmp = New VB6Variant(0) {}
                Case 4
                    tmp = New VB6Variant(0, 0) {}
                Case 6
                    tmp = New VB6Variant(0, 0, 0) {}
                Case 8
                    tmp = New VB6Variant(0, 0, 0, 0) {}
            End Select
        End If

        ' The Object overload copies the surviving elements into the new array and stores that
        ' array in tmp.
        RedimPreserve6(tmp, bounds)
        ' The resized array is wrapped in a new VB6Variant and written back through the ByRef
        ' parameter.
        array = New VB6Variant(tmp)
    End Sub

    ''' <summary>
    ''' RedimPreserve6 for VB6ArrayNew(Of T)
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <param name="bounds"></param>
    ''' <remarks>
    ''' if the array is null, a new array with the given bounds is created
    ''' </remarks>
    Public Sub RedimPreserve6(Of T As New)(ByRef array As VB6ArrayNew(Of T), ByVal ParamArray bounds() As Integer)

        ' A Nothing wrapper is simply created with the requested bounds, so Preserve on an
        ' unallocated array acts like a plain ReDim.
        If array Is Nothing Then
            array = New VB6ArrayNew(Of T)(bounds)
        Else
            ' bounds holds (lower, upper) pairs, so bounds(1) is the requested upper bound of
            ' dimension 1 and bounds(3) that of dimension 2. AndAlso binds tighter than OrElse, so
            ' a rank-2 array must keep its first upper bound and a rank-3 array its first two,
            ' following the VB6 rule that Preserve changes only the last dimension.
            If array.Rank >= 2 AndAlso array.UBound(1) <> bounds(1) OrElse _
                array.Rank >= 3 AndAlso array.UBound(2) <> bounds(3) Then
                VB6Errors.SubscriptOutOfRange(Nothing)
            End If
            ' The wrapper performs the resize itself once the leading dimensions have passed the
            ' check.
            array.ReDimPreserve(bounds)
        End If
    End Sub

    ''' <summary>
    ''' RedimPreserve6 for VB6Array
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Public Sub RedimPreserve6(Of T)(ByRef array As VB6Array(Of T), ByVal ParamArray bounds() As Integer)

        ' Same rules as the VB6ArrayNew overload: a Nothing wrapper is created outright, and an
        ' existing one has its leading upper bounds checked before ReDimPreserve.
        If array Is Nothing Then
            array = New VB6Array(Of T)(bounds)
        Else
            If array.Rank >= 2 AndAlso array.UBound(1) <> bounds(1) OrElse _
                array.Rank >= 3 AndAlso array.UBound(2) <> bounds(3) Then
                VB6Errors.SubscriptOutOfRange(Nothing)
            End If
            array.ReDimPreserve(bounds)
        End If
    End Sub

    ''' <summary>
    ''' RedimPreserve6 for other kinds of arrays
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Public Sub RedimPreserve6(ByRef obj As Object, ByVal ParamArray bounds() As Integer)

        ' Only .NET arrays are accepted here; Nothing and wrapper objects are reported as a type
        ' mismatch.
        If obj Is Nothing OrElse Not obj.GetType.IsArray Then VB6Errors.TypeMismatch(Nothing)

        ' arr has obj's element type and the requested zero-based shape; temp is the old array
        ' viewed as System.Array for rank-independent access.
        Dim arr As System.Array = CreateArray(obj, bounds)
        Dim temp As System.Array = TryCast(obj, System.Array)

        ' The new rank comes from the bound count, so passing four bounds for a one-dimensional
        ' array fails here.
        If temp.Rank <> arr.Rank Then
            Throw New ArgumentException("Redim Preserve can't change the rank of an array")
        ElseIf temp.Rank = 1 Then
            ' Rank 1 copies the overlapping prefix. Growing from 0..9 to 0..14 copies ten
            ' elements; shrinking to 0..4 copies five.
            System.Array.Copy(temp, arr, Math.Min(temp.Length, arr.Length))
        ElseIf temp.Rank = 2 Then
            ' The first dimension must stay the same. The loops then copy the overlapping block,
            ' so columns beyond the smaller second upper bound are either dropped or left at their
            ' defaults.
            If temp IsNot Nothing AndAlso temp.GetUpperBound(0) <> arr.GetUpperBound(0) Then
                VB6Errors.SubscriptOutOfRange(Nothing)
            End If
            For i As Integer = 0 To Math.Min(temp.GetUpperBound(0), arr.GetUpperBound(0))
                For j As Integer = 0 To Math.Min(temp.GetUpperBound(1), arr.GetUpperBound(1))
                    arr.SetValue(temp.GetValue(i, j), i, j)
                Next
            Next
        ElseIf temp.Rank = 3 Then
            ' The first two upper bounds must match, so the i and j loops can use temp's bounds
            ' directly; only the third dimension is clipped with Math.Min.
            If temp IsNot Nothing Then
                If temp.GetUpperBound(0) <> arr.GetUpperBound(0) OrElse temp.GetUpperBound(1) <> arr.GetUpperBound(1) Then
                    VB6Errors.SubscriptOutOfRange(Nothing)
                End If
            End If
            For i As Integer = 0 To temp.GetUpperBound(0)
                For j As Integer = 0 To temp.GetUpperBound(1)
                    For k As Integer = 0 To Math.Min(temp.GetUpperBound(2), arr.GetUpperBound(2))
                        arr.SetValue(temp.GetValue(i, j, k), i, j, k)
                    Next
                Next
            Next
        ElseIf temp.Rank = 4 Then
            ' The first three upper bounds must match, and the copy clips the last two loops with
            ' Math.Min.
            If temp IsNot Nothing Then
                If temp.GetUpperBound(0) <> arr.GetUpperBound(0) _
                    OrElse temp.GetUpperBound(1) <> arr.GetUpperBound(1) _
                    OrElse temp.GetUpperBound(2) <> arr.GetUpperBound(2) Then
                    VB6Errors.SubscriptOutOfRange(Nothing)
                End If
            End If
            For i As Integer = 0 To temp.GetUpperBound(0)
                For j As Integer = 0 To temp.GetUpperBound(1)
                    For k As Integer = 0 To Math.Min(temp.GetUpperBound(2), arr.GetUpperBound(2))
                        For l As Integer = 0 To Math.Min(temp.GetUpperBound(3), arr.GetUpperBound(3))
                            arr.SetValue(temp.GetValue(i, j, k, l), i, j, k, l)
                        Next
                    Next
                Next
            Next
        Else
            ' Ranks above four have no copy path.
            Throw New ArgumentException("RedimPreserve6 isn't defined for arrays with this number of dimensions")
        End If

        ' obj now refers to the new array; the old array itself is left unchanged.
        obj = arr
    End Sub

    ''' <summary>
    ''' RedimPreserve6, one dimension
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <remarks></remarks>
    Public Sub RedimPreserve6(Of T As New)(ByRef array() As T, ByVal lbound As Integer, ByVal ubound As Integer)

        ' Keeps the old elements and initializes only the slots appended at the end.
        CheckArrayBounds(lbound, ubound)

        ' The first new index is the old upper bound + 1. Growing from 0..4 to 0..9 sets lbound to
        ' 5, so elements 5..9 are initialized. Shrinking to 0..2 gives lbound 5, which is above 2,
        ' so nothing is initialized. A Nothing array keeps lbound 0, so every slot is initialized.
        If array IsNot Nothing Then lbound = array.GetUpperBound(0) + 1
        ' ReDim Preserve on a Nothing array simply allocates it. In VB.NET, Preserve may change
        ' only the last dimension, which is why the multi-dimensional overloads check the leading
        ' dimensions first.
        ReDim Preserve array(ubound)
        InitializeSubArray(array, lbound, ubound)
    End Sub

    ''' <summary>
    ''' RedimPreserve6, two dimensions
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <param name="lbound2"></param>
    ''' <param name="ubound2"></param>
    ''' <remarks></remarks>
    Public Sub RedimPreserve6(Of T As New)(ByRef array(,) As T, ByVal lbound As Integer, ByVal ubound As Integer, _
                             ByVal lbound2 As Integer, ByVal ubound2 As Integer)

        CheckArrayBounds(lbound, ubound, lbound2, ubound2)

        ' The first dimension cannot change under Preserve; a mismatch is reported as subscript
        ' out of range before anything is reallocated.
        If array IsNot Nothing AndAlso array.GetUpperBound(0) <> ubound Then
            VB6Errors.SubscriptOutOfRange(Nothing)
        End If
        ' New columns start after the old last column. For old upper bounds (2, 1) resized to (2,
        ' 4), lbound2 becomes 2, and InitializeSubArray covers all rows for columns 2..4.
        If array IsNot Nothing Then lbound2 = array.GetUpperBound(1) + 1
        ReDim Preserve array(ubound, ubound2)
        InitializeSubArray(array, lbound, ubound, lbound2, ubound2)
    End Sub

    ''' <summary>
    ''' RedimPreserve6, three dimensions
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <param name="lbound2"></param>
    ''' <param name="ubound2"></param>
    ''' <param name="lbound3"></param>
    ''' <param name="ubound3"></param>
    ''' <remarks></remarks>
    Public Sub RedimPreserve6(Of T As New)(ByRef array(,,) As T, ByVal lbound As Integer, ByVal ubound As Integer, _
                             ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                             ByVal lbound3 As Integer, ByVal ubound3 As Integer)

        CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3)

        If array IsNot Nothing Then
            ' Both leading upper bounds must match the requested ones before the third dimension
            ' can be resized.
            If array.GetUpperBound(0) <> ubound OrElse array.GetUpperBound(1) <> ubound2 Then
                VB6Errors.SubscriptOutOfRange(Nothing)
            End If
        End If
        ' Only planes past the old third upper bound are initialized; existing planes keep their
        ' preserved values.
        If array IsNot Nothing Then lbound3 = array.GetUpperBound(2) + 1
        ReDim Preserve array(ubound, ubound2, ubound3)
        InitializeSubArray(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3)
    End Sub

    ''' <summary>
    ''' RedimPreserve6, four dimensions
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="array"></param>
    ''' <param name="lbound"></param>
    ''' <param name="ubound"></param>
    ''' <param name="lbound2"></param>
    ''' <param name="ubound2"></param>
    ''' <param name="lbound3"></param>
    ''' <param name="ubound3"></param>
    ''' <param name="lbound4"></param>
    ''' <param name="ubound4"></param>
    ''' <remarks></remarks>
    Public Sub RedimPreserve6(Of T As New)(ByRef array(,,,) As T, ByVal lbound As Integer, ByVal ubound As Integer, _
                             ByVal lbound2 As Integer, ByVal ubound2 As Integer, _
                             ByVal lbound3 As Integer, ByVal ubound3 As Integer, _
                             ByVal lbound4 As Integer, ByVal ubound4 As Integer)

        CheckArrayBounds(lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)

        If array IsNot Nothing Then
            ' The first three upper bounds must match; only the fourth may change.
            If array.GetUpperBound(0) <> ubound OrElse array.GetUpperBound(1) <> ubound2 OrElse _
                array.GetUpperBound(2) <> ubound3 Then
                VB6Errors.SubscriptOutOfRange(Nothing)
            End If
        End If
        ' The fourth-dimension range starts after the old last index, so only the appended slices
        ' are initialized.
        If array IsNot Nothing Then lbound4 = array.GetUpperBound(3) + 1
        ReDim Preserve array(ubound, ubound2, ubound3, ubound4)
        InitializeSubArray(array, lbound, ubound, lbound2, ubound2, lbound3, ubound3, lbound4, ubound4)
    End Sub

    ''' <summary>
    ''' TransposeArray6
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="arr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <VB6Annotation(WarningID:=VB6WarningID.ForEachOnMultidimArray)>
    Public Function TransposeArray6(Of T)(ByVal arr(,) As T) As T(,)
        ' get the upper bounds
        Dim ub0 As Integer = arr.GetUpperBound(0)
        ' The result is built with the upper bounds swapped, and the loops start at index 0 in
        ' every dimension.
        Dim ub1 As Integer = arr.GetUpperBound(1)

        ' create the array to be returned
        Dim result(ub1, ub0) As T

        ' copy values
        For i As Integer = 0 To ub0
            For j As Integer = 0 To ub1
                ' For a 2x3 input (upper bounds 1 and 2) the result is 3x2, and arr(1, 2) lands in
                ' result(2, 1).
                result(j, i) = arr(i, j)
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' TranposeArray for three  dimensions
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="arr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <VB6Annotation(WarningID:=VB6WarningID.ForEachOnMultidimArray)>
    Public Function TransposeArray6(Of T)(ByVal arr(,,) As T) As T(,,)
        ' get all the bounds
        Dim ub0 As Integer = arr.GetUpperBound(0)
        Dim ub1 As Integer = arr.GetUpperBound(1)
        Dim ub2 As Integer = arr.GetUpperBound(2)

        ' create the array to be returned
        Dim result(ub2, ub1, ub0) As T

        ' copy values
        For i As Integer = 0 To ub0
            For j As Integer = 0 To ub1
                For k As Integer = 0 To ub2
                    ' The index order is fully reversed rather than only the first two indices
                    ' being swapped: arr(i, j, k) goes to result(k, j, i), so a 2x3x4 input yields
                    ' a 4x3x2 result.
                    result(k, j, i) = arr(i, j, k)
                Next
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' TransposeArray6 for four dimensions
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="arr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <VB6Annotation(WarningID:=VB6WarningID.ForEachOnMultidimArray)>
    Public Function TransposeArray6(Of T)(ByVal arr(,,,) As T) As T(,,,)
        ' get all the bounds
        Dim ub0 As Integer = arr.GetUpperBound(0)
        Dim ub1 As Integer = arr.GetUpperBound(1)
        Dim ub2 As Integer = arr.GetUpperBound(2)
        Dim ub3 As Integer = arr.GetUpperBound(3)

        ' create the array to be returned
        Dim result(ub3, ub2, ub1, ub0) As T

        ' copy values
        For i As Integer = 0 To ub0
            For j As Integer = 0 To ub1
                For k As Integer = 0 To ub2
                    For m As Integer = 0 To ub3
                        ' Full reversal again: arr(0, 1, 2, 3) lands in result(3, 2, 1, 0).
                        result(m, k, j, i) = arr(i, j, k, m)
                    Next
                Next
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' TransposeArray6 for VB6Array
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="arr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <VB6Annotation(WarningID:=VB6WarningID.ForEachOnMultidimArray)>
    Public Function TransposeArray6(Of T)(ByVal arr As VB6Array(Of T)) As Collections.IEnumerable

        ' Returns an untyped IEnumerable because the shape of the result depends on the wrapper's
        ' rank at run time.
        Return TransposeArrayCore(arr)
    End Function

    Friend Function TransposeArrayCore(Of T)(ByVal arr As VB6Array(Of T)) As Collections.IEnumerable
        Dim result As Collections.IEnumerable

        ' A one-dimensional wrapper is returned as the same object, not as a copy.
        If arr.Rank = 1 Then
            result = arr
        ElseIf arr.Rank = 2 Then
            ' UBound6 takes 1-based dimension numbers, so the result's first dimension is sized
            ' from the wrapper's second dimension.
            Dim tmp(UBound6(arr, 2), UBound6(arr, 1)) As T
            For i As Integer = 0 To UBound6(arr, 1)
                For j As Integer = 0 To UBound6(arr, 2)
                    tmp(j, i) = arr(i, j)
                Next
            Next
            result = tmp
        Else
            ' Every rank other than 1 and 2 takes this three-dimensional path, which reverses the
            ' indices as the array overload does.
            Dim tmp(UBound6(arr, 3), UBound6(arr, 2), UBound6(arr, 1)) As T
            For i As Integer = 0 To UBound6(arr, 1)
                For j As Integer = 0 To UBound6(arr, 2)
                    For k As Integer = 0 To UBound6(arr, 3)
                        tmp(k, j, i) = arr(i, j, k)
                    Next
                Next
            Next
            result = tmp
        End If

        Return result
    End Function

#Region "UBound & LBound"
    ''' <summary>
    ''' Emulates VB6 LBound function
    ''' </summary>
    ''' <param name="arr"></param>
    ''' <param name="rank"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LBound6(ByVal arr As Object, Optional ByVal rank As Integer = 1) As Integer

        ' Nothing has no bounds and is reported as subscript out of range; the Return 0 gives the
        ' function a value if that call returns.
        If arr Is Nothing Then
            VB6Errors.SubscriptOutOfRange(Nothing)
            Return 0
        ElseIf TypeOf arr Is System.Array Then
            ' rank is 1-based as in VB6, while .NET dimensions are 0-based, so LBound6(a, 2) reads
            ' GetLowerBound(1). A rank of 0, or one above the array's rank, makes GetLowerBound
            ' throw IndexOutOfRangeException.
            Return DirectCast(arr, System.Array).GetLowerBound(rank - 1)
        ElseIf TypeOf arr Is IVB6Array Then
            ' Wrappers and variants receive the 1-based rank unchanged.
            Return DirectCast(arr, IVB6Array).LBound(rank)
        ElseIf TypeOf arr Is VB6Variant Then
            Return DirectCast(arr, VB6Variant).LBound(rank)
        Else
            VB6Errors.TypeMismatch(Nothing)
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Emulates VB6 UBound function
    ''' </summary>
    ''' <param name="arr"></param>
    ''' <param name="rank"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UBound6(ByVal arr As Object, Optional ByVal rank As Integer = 1) As Integer

        ' Both Nothing and unsupported types fall through to the Return 0 at the end after their
        ' error reports.
        If arr Is Nothing Then
            VB6Errors.SubscriptOutOfRange(Nothing)
        ElseIf TypeOf arr Is System.Array Then
            ' For an array declared Integer(4, 9), UBound6(a, 2) reads GetUpperBound(1) and
            ' returns 9.
            Return DirectCast(arr, System.Array).GetUpperBound(rank - 1)
        ElseIf TypeOf arr Is IVB6Array Then
            Return DirectCast(arr, IVB6Array).UBound(rank)
        ElseIf TypeOf arr Is VB6Variant Then
            Return DirectCast(arr, VB6Variant).UBound(rank)
        Else
            VB6Errors.TypeMismatch(Nothing)
        End If
        Return 0
    End Function
#End Region

End Module
