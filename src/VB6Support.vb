Option Strict On
Option Explicit On

Imports System.Reflection        ' to use Assembly and MethodInfo
Imports System.Resources
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Text
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Globalization
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Activation
Imports Microsoft.VisualBasic.CompilerServices

''' <summary>
''' This Module contains API typically used in conjunction with the VB6 
''' language and compiler.
''' </summary>
Public Module VB6Support
    ' the value returned by all relational operator when one or both arguments are Null --- initialized to the proper value
    Private _DefaultNullValue6 As Object = False

    ''' <summary>Represents the date 30Dec1899 corresponding to the empty value for Date variables</summary>
    Public Const EmptyDate6 As Date = #12/30/1899#
    ''' <summary>The lowest date supported by the DTPicker control</summary>
    Public Const VB6DTPicker_MinDate As Date = #1/1/1753#

    ''' <summary>The highest date supported by the DTPicker control</summary>
    Public Const VB6DTPicker_MaxDate As Date = #12/31/9998#

    ' a dictionary used to keep track of VB6 objects --- it's filled only if the ObjPtr() function is invoked
    Private ReadOnly _objectRefs As New Dictionary(Of Integer, WeakReference)
    ''' <summary>
    ''' This stays Nothing until the first GetPictureHandle6 call with a non-Nothing Image.
    ''' </summary>
    Private _getHandleMethodInfo As MethodInfo

    ' the currently used object ID (used by the ObjectPtr function)
    Private _objectID As Integer = 4096

    ''' <summary>
    ''' ByteArrayToString6(Byte()) As String
    ''' The VB6 runtime behavior when converting a Byte array to a String: it turns each pair of bytes 
    ''' into a UTF-16 character, and then concatenates these chars in a string
    ''' </summary>
    Public Function ByteArrayToString6(ByVal bytes() As Byte) As String
        Dim sb As New StringBuilder
        ' Bytes are read in little-endian pairs. {&H41, 0, &H42, 0} gives "AB".
        For index As Integer = 0 To bytes.Length - 1 Step 2
            Dim newChar As UInt16 = bytes(index)
            ' A trailing odd byte becomes the low byte of a last char with high byte 0, so
            ' {&H41, 0, &H42} also gives "AB".
            If index + 1 < bytes.Length Then newChar += CUShort(CInt(bytes(index + 1)) << 8)
            sb.Append(ChrW(newChar))
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' ByteArrayToString6(VB6Array(Of Byte)) As String
    ''' The VB6 runtime behavior when converting a Byte array to a String: it turns each pair of bytes 
    ''' into a UTF-16 character, and then concatenates these chars in a string
    ''' </summary>
    Public Function ByteArrayToString6(ByVal bytes As VB6Array(Of Byte)) As String
        Return VB6Support.ByteArrayToString6(bytes.Items)
    End Function

    ''' <summary>
    ''' ByteArrayToString6(Object) As String
    ''' The VB6 runtime behavior when converting a Byte array to a String: it turns each pair of bytes 
    ''' into a UTF-16 character, and then concatenates these chars in a string
    ''' </summary>
    Public Function ByteArrayToString6(ByVal value As Object) As String
        ' A byte array is decoded in pairs. Nothing returns Nothing rather than "", and any
        ' other value, including a String, goes through ToString.
        Dim bytes() As Byte = TryCast(value, Byte())
        If bytes IsNot Nothing Then
            Return VB6Support.ByteArrayToString6(bytes)
        ElseIf value Is Nothing Then
            Return Nothing
        Else
            Return value.ToString
        End If
    End Function

    ''' <summary>
    ''' BitmapToIcon6(ByVal image As Object) As System.Drawing.Icon
    ''' If bitmap is actually an icon, then return it as is
    ''' </summary>
    Public Function BitmapToIcon6(ByVal image As Object) As Icon
        ' A Bitmap is turned into an Icon through a new HICON. An Icon passes through, and any
        ' other value, including a Metafile, gives Nothing.
        Dim img As Bitmap = TryCast(image, Bitmap)
        If img IsNot Nothing Then
            Return Icon.FromHandle(img.GetHicon)
        Else
            Return TryCast(image, Icon)
        End If
    End Function

    ''' <summary>
    ''' CloneArray6(ByVal value As Array) As Array
    ''' Clones an Array if value is an array, or returns the original value for any other value
    ''' </summary>
    Public Function CloneArray6(ByVal value As Object) As Object
        Dim arr As Array = TryCast(value, Array)
        If arr Is Nothing Then
            Return value
        Else
            ' Array.Clone is shallow, so reference elements are shared with the original.
            ' Nothing and non-array values come back unchanged.
            Return arr.Clone()
        End If
    End Function

    ''' <summary>
    ''' Clone1DArray6(Of T)(ByVal array() As T, Optional ByVal deepCloning As Boolean = False) As T()
    ''' An efficient way to clone 1-dim arrays
    ''' </summary>
    Public Function CloneArray6(Of T)(ByVal arr() As T, Optional ByVal deepCloning As Boolean = False) As T()
        ' A caller's False is overridden when T requires deep cloning. Passing False therefore
        ' never forces a shallow copy of such arrays; only True forces a deep copy.
        If Not deepCloning Then
            deepCloning = VB6Support.TypeRequiresDeepCloning(GetType(T))
        End If

        ' handle the easy cases: no need for deep cloning, or empty array
        ' check that first to avoid problems with array of strings with empty value
        If arr Is Nothing OrElse arr.Length = 0 Then Return arr
        ' shallow copy?
        If Not deepCloning Then Return DirectCast(arr.Clone(), T())

        ' deep copying 
        Dim result((arr.GetUpperBound(0))) As T
        ' A T() array is always zero-based, so result has the same indexes as arr.
        For i As Integer = 0 To arr.GetUpperBound(0)
            Dim element As Object = arr(i)
            If element IsNot Nothing Then
                If TypeOf element Is Array Then
                    element = CloneArrayDeep(DirectCast(element, Array))
                ElseIf TypeOf element Is IVB6Array Then
                    element = DirectCast(element, IVB6Array).Clone(True)
                Else
                    ' Nothing elements are copied as Nothing. An element that is not an array,
                    ' an IVB6Array or an ICloneable makes this DirectCast throw
                    ' InvalidCastException.
                    element = DirectCast(element, ICloneable).Clone()
                End If
            End If
            ' For a value-type T, the cloned boxed value is unboxed back into the result slot.
            result(i) = CType(element, T)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Clone2DArray6(Of T)(ByVal array(,) As T, Optional ByVal deepCloning As Boolean = False) As T(,)
    ''' An efficient way to clone 2-dim arrays
    ''' </summary>
    Public Function CloneArray6(Of T)(ByVal arr(,) As T, Optional ByVal deepCloning As Boolean = False) As T(,)
        If Not deepCloning Then
            deepCloning = VB6Support.TypeRequiresDeepCloning(GetType(T))
        End If

        ' handle the easy cases: no need for deep cloning, or empty array
        ' check that first to avoid problems with string arrays with empty values
        If arr Is Nothing OrElse arr.Length = 0 Then Return arr
        ' shallow copy?
        If Not deepCloning Then Return DirectCast(arr.Clone(), T(,))

        ' deep copying 
        Dim result(arr.GetUpperBound(0), arr.GetUpperBound(1)) As T
        ' The result is sized from the upper bounds and the loops start at 0, so every
        ' dimension of arr is taken to start at 0.
        For i As Integer = 0 To arr.GetUpperBound(0)
            For j As Integer = 0 To arr.GetUpperBound(1)
                Dim element As Object = arr(i, j)
                If element IsNot Nothing Then
                    If TypeOf element Is Array Then
                        element = CloneArrayDeep(DirectCast(element, Array))
                    ElseIf TypeOf element Is IVB6Array Then
                        element = DirectCast(element, IVB6Array).Clone(True)
                    Else
                        element = DirectCast(element, ICloneable).Clone()
                    End If
                End If
                result(i, j) = CType(element, T)
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Clone3DArray6(Of T)(ByVal array(,,) As T, Optional ByVal deepCloning As Boolean = False) As T(,,)
    ''' An efficient way to clone 3-dim arrays
    ''' </summary>
    Public Function CloneArray6(Of T)(ByVal arr(,,) As T, Optional ByVal deepCloning As Boolean = False) As T(,,)
        If Not deepCloning Then
            deepCloning = VB6Support.TypeRequiresDeepCloning(GetType(T))
        End If

        ' handle the easy cases: no need for deep cloning, or empty array
        ' check that first to avoid problems with string arrays with empty values
        If arr Is Nothing OrElse arr.Length = 0 Then Return arr
        ' shallow copy?
        If Not deepCloning Then Return DirectCast(arr.Clone(), T(,,))

        ' deep copying 
        Dim result(arr.GetUpperBound(0), arr.GetUpperBound(1), arr.GetUpperBound(2)) As T
        For i As Integer = 0 To arr.GetUpperBound(0)
            For j As Integer = 0 To arr.GetUpperBound(1)
                For k As Integer = 0 To arr.GetUpperBound(2)
                    Dim element As Object = arr(i, j, k)
                    If element IsNot Nothing Then
                        If TypeOf element Is Array Then
                            element = CloneArrayDeep(DirectCast(element, Array))
                        ElseIf TypeOf element Is IVB6Array Then
                            element = DirectCast(element, IVB6Array).Clone(True)
                        Else
                            element = DirectCast(element, ICloneable).Clone()
                        End If
                    End If
                    result(i, j, k) = CType(element, T)
                Next
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Clone4DArray6(Of T)(ByVal arr(,,,) As T, Optional ByVal deepCloning As Boolean = False) As T(,,,)
    ''' An efficient way to clone 4-dim arrays
    ''' </summary>
    Public Function CloneArray6(Of T)(ByVal arr(,,,) As T, Optional ByVal deepCloning As Boolean = False) As T(,,,)
        If Not deepCloning Then
            deepCloning = VB6Support.TypeRequiresDeepCloning(GetType(T))
        End If

        ' handle the easy cases: no need for deep cloning, or empty array
        ' check that first to avoid problems with string arrays with empty values
        If arr Is Nothing OrElse arr.Length = 0 Then Return arr
        ' shallow copy?
        If Not deepCloning Then Return DirectCast(arr.Clone(), T(,,,))

        ' deep copying 
        Dim result(arr.GetUpperBound(0), arr.GetUpperBound(1), arr.GetUpperBound(2), arr.GetUpperBound(3)) As T
        For i As Integer = 0 To arr.GetUpperBound(0)
            For j As Integer = 0 To arr.GetUpperBound(1)
                For k As Integer = 0 To arr.GetUpperBound(2)
                    For L As Integer = 0 To arr.GetUpperBound(3)
                        Dim element As Object = arr(i, j, k, L)
                        If element IsNot Nothing Then
                            If TypeOf element Is Array Then
                                element = CloneArrayDeep(DirectCast(element, Array))
                            ElseIf TypeOf element Is IVB6Array Then
                                element = DirectCast(element, IVB6Array).Clone(True)
                            ElseIf TypeOf element Is ICloneable Then
                                element = DirectCast(element, ICloneable).Clone()
                            Else
                                Throw New ArgumentException("Array contains non-cloneable elements")
                            End If
                        End If
                        result(i, j, k, L) = CType(element, T)
                    Next
                Next
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' CloneVB6Array6(Of T)(ByVal array As VB6Array(Of T), Optional ByVal deepCloning As Boolean = False) As VB6Array(Of T)
    ''' An efficient way to clone VB6Array(Of T) arrays
    ''' </summary>
    Public Function CloneArray6(Of T)(ByVal array As VB6Array(Of T), Optional ByVal deepCloning As Boolean = False) As VB6Array(Of T)
        ' deepCloning is passed through unchanged; unlike the plain-array overloads,
        ' TypeRequiresDeepCloning is not consulted here.
        If array IsNot Nothing Then Return DirectCast(DirectCast(array, IVB6Array).Clone(deepCloning), VB6Array(Of T))
        Return Nothing
    End Function

    Private Function CloneArrayDeep(ByVal arr As Array) As Array
        If arr Is Nothing OrElse arr.Length = 0 Then Return arr
        ' 1 dimension arrays
        If arr.Rank = 1 Then
            ' Cloning first gives a result with the same element type, rank and lower bounds.
            ' The loop then overwrites each slot with a cloned element.
            Dim result As Array = CType(arr.Clone(), Array)
            ' These loops use the real lower bounds, so non-zero-based nested arrays are
            ' handled.
            For i As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                result.SetValue(CloneElement(arr.GetValue(i)), i)
            Next
            Return result
            ' 2 dimension arrays
        ElseIf arr.Rank = 2 Then
            Dim result As Array = CType(arr.Clone(), Array)
            For i As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                For j As Integer = arr.GetLowerBound(1) To arr.GetUpperBound(1)
                    result.SetValue(CloneElement(arr.GetValue(i, j)), i, j)
                Next
            Next
            Return result
            ' 3 dimension arrays
        ElseIf arr.Rank = 3 Then
            Dim result As Array = CType(arr.Clone(), Array)
            For i As Integer = arr.GetLowerBound(0) To arr.GetUpperBound(0)
                For j As Integer = arr.GetLowerBound(1) To arr.GetUpperBound(1)
                    For k As Integer = arr.GetLowerBound(2) To arr.GetUpperBound(2)
                        result.SetValue(CloneElement(arr.GetValue(i, j, k)), i, j, k)
                    Next
                Next
            Next
            Return result
        Else
            ' Only ranks 1 to 3 are handled; rank 4 or higher raises ArgumentException.
            Throw New ArgumentException("Deep cloning of arrays with 3 or more dimensions isn't supported")
        End If
    End Function

    ''' <summary>
    ''' CloneCollection6(ByVal enumerator As IEnumerable) As List(Of Object)
    ''' Returns a List(Of Object) object containing a shallow copy of this collection
    ''' </summary>
    Public Function CloneCollection6(ByVal enumerator As IEnumerable) As IEnumerable
        ' This is a shallow snapshot, so the elements are shared with the source. A String
        ' enumerates as its Chars, and Nothing fails at the For Each.
        Dim result As New List(Of Object)
        For Each current As Object In enumerator
            result.Add(current)
        Next
        Return result
    End Function

    ''' <summary>
    ''' CloneCollection6(ByVal enumerator As Object) As List(Of Object)
    ''' Returns a List(Of Object) object containing a shallow copy of this collection
    ''' </summary>
    Public Function CloneCollection6(ByVal enumerator As Object) As IEnumerable
        ' A value that is not IEnumerable raises InvalidCastException here.
        Return CloneCollection6(CType(enumerator, IEnumerable))
    End Function

    ''' <summary>
    ''' Values that are neither arrays nor ICloneable are returned as they are, so nested arrays
    ''' never throw for non-cloneable elements. IVB6Array elements are cloned only if they are
    ''' ICloneable.
    ''' </summary>
    Private Function CloneElement(ByVal element As Object) As Object
        If element IsNot Nothing Then
            If TypeOf element Is Array Then
                Return CloneArrayDeep(DirectCast(element, Array))
            ElseIf TypeOf element Is ICloneable Then
                Return DirectCast(element, ICloneable).Clone()
            End If
        End If
        Return element
    End Function

    ' compare two values according to VB6 Compare rules
    Private Function Compare6(ByVal value1 As Object, ByVal value2 As Object) As Integer
        ' empty equals empty, and is lower than any other value
        If VB6VariantMethods.IsEmpty6(value1) Then
            ' Empty is tested before every type check. Empty equals only Empty and is lower
            ' than any other value, even 0; LessThan6(Empty, 0) is True.
            If VB6VariantMethods.IsEmpty6(value2) Then
                Return 0
            Else
                Return -1
            End If
        ElseIf VB6VariantMethods.IsEmpty6(value2) Then
            Return 1
        ElseIf VB6VariantMethods.IsObject6(value1) OrElse VB6VariantMethods.IsObject6(value2) Then
            ' invalid object used 
            VB6Errors.TypeMismatch(Nothing)
            ' This Return runs only if TypeMismatch returns without throwing. Objects and
            ' arrays never reach the numeric, date or string comparisons.
            Return 0
        ElseIf VB6Methods.IsArray6(value1) OrElse VB6Methods.IsArray6(value2) Then
            ' invalid array used
            VB6Errors.TypeMismatch(Nothing)
            Return 0
        ElseIf (TypeOf value1 IsNot String OrElse TypeOf value2 IsNot String) _
                AndAlso (VB6Methods.IsNumeric6(value1) OrElse VB6Methods.IsNumeric6(value2)) Then
            ' if at least one of the two is a number, convert both to it
            ' unless both arguments are strings
            Try
                ' This branch is taken when at least one side is a number and the two sides
                ' are not both strings. 10 against "9" compares as numbers and is greater,
                ' while "10" against "9" skips this branch and compares as culture-aware
                ' strings, where "10" is lower. A string that cannot be parsed, such as "abc"
                ' against 5, raises FormatException, which becomes a type mismatch.
                Return GetNumericValue(value1).CompareTo(GetNumericValue(value2))
            Catch
                VB6Errors.TypeMismatch(Nothing)
                Return 0
            End Try
        ElseIf TypeOf value1 Is Date OrElse TypeOf value2 Is Date Then
            ' compare as dates
            Try
                ' Dates are compared only when the numeric branch did not apply. A value
                ' CDate6 cannot convert becomes a type mismatch.
                Return VB6Methods.CDate6(value1).CompareTo(VB6Methods.CDate6(value2))
            Catch
                VB6Errors.TypeMismatch(Nothing)
                Return 0
            End Try
        Else
            ' compare as strings
            Return String.Compare(value1.ToString, value2.ToString, StringComparison.CurrentCulture)
        End If
    End Function

    ''' <summary>Concatenates arguments that can be either strings or Nulls</summary>
    Public Function Concat6(ByVal ParamArray args() As Object) As Object
        ' this is more complex than it should
        Dim result As Object = args(0)
        ' args(0) is the starting value, and Null or Empty arguments are skipped.
        ' Concat6(Null, "a") gives "a", Concat6("a", Null) gives "a", and Concat6(Null, Null)
        ' returns the first Null. A call with no arguments fails on args(0).
        For index As Integer = 1 To UBound(args)
            If Not VB6VariantMethods.IsNull6(args(index)) And Not VB6VariantMethods.IsEmpty6(args(index)) Then
                If VB6VariantMethods.IsNull6(result) Or VB6VariantMethods.IsEmpty6(result) Then result = ""
                result = CStr(result) & CStr(args(index))
            End If
        Next
        Return result
    End Function

    ''' <summary>system colors are not supported, so replace wSystemColor with wBackColor and wSystemColorText with wForeColor</summary>
    Public Sub ConvertSystemColors6(ByVal container As Control)
        ' convert foreground colors
        Dim foreColor As Integer = VB6Utils.ToOleColor(container.ForeColor)
        ' Each color makes a round trip through its OLE integer, and that round trip is the
        ' whole conversion.
        container.ForeColor = VB6Utils.FromOleColor(foreColor)

        ' convert background colors
        Dim backColor As Integer = VB6Utils.ToOleColor(container.BackColor)
        container.BackColor = VB6Utils.FromOleColor(backColor)

        ' recurse to children
        For Each child As Control In container.Controls
            ' The recursion visits every descendant, depth first.
            ConvertSystemColors6(child)
        Next
    End Sub

    ''' <summary>casts a date to a double, and returns it</summary>
    Public Function DateToDouble6(ByVal value As DateTime) As Double
        ' OLE Automation dates count days from 30 Dec 1899, so EmptyDate6 gives 0 and 1 Jan
        ' 1900 at noon gives 2.5.
        Return value.ToOADate
    End Function

    ''' <summary>casts a date to a double, and returns it</summary>
    Public Function DateToDouble6(ByVal value As Object) As Double
        ' CDate parses strings with the current culture's date format.
        Return DateToDouble6(CDate(value))
    End Function

    ''' <summary>VB6-compatible / operator, which may raise exceptions</summary>
    Public Function Div6(ByVal num1 As Double, ByVal num2 As Double) As Double
        ' VB6 throws the Overflow exception if the first operand is nonzero
        ' while Visual Basic doesn't throw anything
        If num2 = 0 Then
            ' 0 / 0 raises error 6 and any other division by zero raises error 11. Err.Raise
            ' throws, so the division below only runs with a nonzero divisor and never yields
            ' Infinity or NaN.
            If num1 = 0 Then
                Err.Raise(6) ' Overflow
            Else
                Err.Raise(11) ' Divide by zero
            End If
        End If
        Return num1 / num2
    End Function

    ''' <summary>VB6-compatible / operator, which may raise exceptions</summary>
    Public Function Div6(ByVal num1 As Object, ByVal num2 As Object) As Double
        Dim d1, d2 As Double
        Try
            d1 = CDbl(num1) : d2 = CDbl(num2)
        Catch
            VB6Errors.TypeMismatch(Nothing)
        End Try
        Return Div6(d1, d2)
    End Function

    ''' <summary>casts a double to a date, and returns it</summary>
    Public Function DoubleToDate6(ByVal value As Double) As DateTime
        ' FromOADate raises ArgumentException outside roughly -657435 to 2958466. For negative
        ' values the fraction is still a positive time of day, so -1.25 is 29 Dec 1899 at
        ' 6:00.
        Return DateTime.FromOADate(value)
    End Function

    ''' <summary>casts a double to a date, and returns it</summary>
    Public Function DoubleToDate6(ByVal value As Object) As DateTime
        Return DoubleToDate6(CDbl(value))
    End Function

    ' return a Byte() array containing the bytes that in the VB6 ANSI charset 
    ' represent the text in source, which can be of any type
    Private Function EncodeAsTextBytes(ByVal source As Object) As Byte()
        ' A byte array is returned as the same instance. The callers only copy out of it.
        If TypeOf source Is Byte() Then
            Return DirectCast(source, Byte())
        End If
        source = VB6VariantMethods.GetVB6VariantValue(source)
        ' The result is UTF-16LE, two bytes per char, so every byte position in the *B
        ' functions counts half-characters.
        Dim text As String = Functions.FixNullString(source)

        ' first step: convert source string into a VB6-style ANSI string (this is 
        ' not needed in Visual Basic .NET because WideCharToMultiByte conversion 
        ' is automatic)
        Return Encoding.Unicode.GetBytes(text)
    End Function

    ''' <summary>
    ''' start is 0-based and counts bytes. With returnByteArray False, an odd length is rounded
    ''' up by one zero byte, so the last char is completed. For example, "ABC" is 41 00 42 00 43
    ''' 00; length 3 copies 41 00 42, pads one 0, and decodes to "AB".
    ''' </summary>
    Private Function EncodeExtractSubstring(ByVal textBytes() As Byte, ByVal start As Integer, ByVal length As Integer, Optional ByVal returnByteArray As Boolean = False) As Object
        If start < 0 OrElse length < 0 Then
            VB6Errors.InvalidProcedureCall(Nothing)
        End If

        ' allocate space for substring
        Dim resultLen As Integer = length
        ' increase odd length because conversion from MBCS to Unicode is always 2:1
        If Not returnByteArray AndAlso length Mod 2 <> 0 Then resultLen += 1

        ' If start is past the end, resultLen becomes 0 and Dim resultBytes(-1) creates an
        ' empty array, so the result is "" or an empty Byte().
        If start > textBytes.Length Then
            resultLen = 0
        ElseIf start + length > textBytes.Length Then
            ' A request running past the end is cut to the bytes that remain. In that case no
            ' padding byte is added, even for an odd length.
            resultLen = textBytes.Length - start
            length = resultLen
        End If

        Dim resultBytes(resultLen - 1) As Byte
        ' extract string from Unicode string
        If resultLen > 0 Then
            ' Only length bytes are copied, so the padding byte, when present, stays 0.
            Array.Copy(textBytes, start, resultBytes, 0, length)
        End If

        If returnByteArray Then Return resultBytes
        ' return a String by interpreting MBCS bytes
        Return Encoding.Unicode.GetString(resultBytes)
    End Function

    Public Function EncodeInputB6(ByVal number As Integer, ByVal filenum As Integer, Optional ByVal returnBytes As Boolean = False) As Object
        ' An odd byte count is rounded up to whole characters. For example, 5 bytes reads 3
        ' chars, giving 6 bytes, and the extract below takes 5 of them and pads back to 6.
        Dim resultLen As Integer = If(number Mod 2 = 0, number, number + 1)
        ' read (resultLen \ 2) characters because input files open in ANSI
        Dim text As String = InputString(filenum, resultLen \ 2)

        ' first step: convert source string into a VB6-style ANSI string (this is 
        ' not needed in Visual Basic .NET because WideCharToMultiByte conversion 
        ' is automatic
        Dim textBytes() As Byte = EncodeAsTextBytes(text)

        ' now extract required bytes (ignore trailing spaces)
        Return EncodeExtractSubstring(textBytes, 0, number, returnBytes)
    End Function

    ''' <summary>
    ''' For "ABC", LeftB with length 3 returns "AB" as a string but {&amp;H41, 0, &amp;H42} as a
    ''' byte array, because only the string result is padded to an even length.
    ''' </summary>
    Public Function EncodeLeftB6(ByVal text As Object, ByVal length As Integer, Optional ByVal returnByteArray As Boolean = False) As Object
        ' first step: convert source string into a VB6-style ANSI string (this is 
        ' not needed in Visual Basic .NET because WideCharToMultiByte conversion 
        ' is automatic
        Dim textBytes() As Byte = EncodeAsTextBytes(text)

        ' then read the required substring
        Return EncodeExtractSubstring(textBytes, 0, length, returnByteArray)
    End Function

    Public Function EncodeMidB6(ByVal text As Object, ByVal start As Integer, Optional ByVal returnByteArray As Boolean = False) As Object
        ' Integer.MaxValue marks "to the end of the text"; an explicit length of
        ' Integer.MaxValue from a caller is treated the same way.
        Return EncodeMidB6(text, start, Integer.MaxValue, returnByteArray)
    End Function

    Public Function EncodeMidB6(ByVal text As Object, ByVal start As Integer, ByVal length As Integer, Optional ByVal returnByteArray As Boolean = False) As Object
        ' first step: convert source string into a VB6-style ANSI string (this is 
        ' not needed in Visual Basic .NET because WideCharToMultiByte conversion 
        ' is automatic
        Dim textBytes() As Byte = EncodeAsTextBytes(text)

        ' then read the required substring
        If start > textBytes.Length Then
            ' A start past the last byte returns an empty value of the requested kind without
            ' calling EncodeExtractSubstring.
            If returnByteArray Then Return New Byte() {}
            Return ""
        End If
        ' start is 1-based. For "ABC" (6 bytes) with start 3, length becomes 6 - 3 + 1 = 4;
        ' the copy starts at byte 2 and gives "BC". A start of 0 or less reaches
        ' EncodeExtractSubstring as a negative start.
        If length = Integer.MaxValue Then length = textBytes.Length - start + 1
        Return EncodeExtractSubstring(textBytes, start - 1, length, returnByteArray)
    End Function

    ''' <summary>
    ''' The start is the byte count minus length, floored at 0. For "ABC" with length 4 it is 2,
    ''' giving "BC"; a length larger than the text returns the whole text.
    ''' </summary>
    Public Function EncodeRightB6(ByVal text As Object, ByVal length As Integer, Optional ByVal returnByteArray As Boolean = False) As Object
        ' first step: convert source string into a VB6-style ANSI byte array (this is 
        ' not needed in Visual Basic .NET because WideCharToMultiByte conversion 
        ' is automatic
        Dim textBytes() As Byte = EncodeAsTextBytes(text)

        ' then read the required substring
        Return EncodeExtractSubstring(textBytes, Math.Max(textBytes.Length - length, 0), length, returnByteArray)
    End Function


    ''' <summary>
    ''' StrConv6(ByVal Value As Object, ByVal conv As VbStrConv, ByVal LCID As Integer, ByVal returnByteArray As Boolean) As Object
    ''' VB6 StrConv statement emulation
    ''' </summary>
    Public Function EncodeStr6(ByVal value As Object, ByVal convType As VBA.VbStrConv, Optional ByVal localeID As Integer = 0, Optional ByVal returnByteArray As Boolean = False) As Object
        ' A Byte() is converted at the byte level. Any other value is turned into a String,
        ' and for the two Unicode flags it re-enters this function as its UTF-16 bytes.
        Dim byteArray() As Byte = TryCast(value, Byte())
        ' when converting from a byte array, handle things at the binary level to minimize conversion problems
        If byteArray IsNot Nothing Then
            ' convert from Unicode to ANSI
            If (convType And VBA.VbStrConv.vbFromUnicode) <> 0 Then
                ' Encoding.Default is the system ANSI code page, so the result depends on the
                ' machine's regional settings.
                byteArray = System.Text.Encoding.Convert(System.Text.Encoding.Unicode, System.Text.Encoding.Default, byteArray)
                ' This returns before the padding step, so a byte result keeps the exact
                ' length the ANSI conversion produced.
                If returnByteArray Then Return byteArray

                ' VB6 preserves Nulls (odd numbers of bytes), but .NET converting methods don't
                If (byteArray.Length Mod 2) <> 0 AndAlso byteArray(byteArray.Length - 1) <> 0 Then
                    ' ReDim Preserve with the old length as the new upper bound adds one zero
                    ' byte, so 3 bytes become 4. Unicode.GetString below then sees whole pairs
                    ' and keeps the odd byte. An odd array that already ends in 0 is left as
                    ' it is.
                    ReDim Preserve byteArray(byteArray.Length)
                End If
            Else
                ' drop any trailing Null byte before converting
                ' only if it's preceded by an even number of bytes
                If byteArray.Length > 0 AndAlso byteArray(byteArray.Length - 1) = 0 AndAlso byteArray.Length Mod 2 = 0 Then
                    ' This walk runs only when the array has an even length and ends in a zero
                    ' byte. It steps over characters rather than bytes: a DBCS lead byte takes
                    ' its trail byte with it, so the step is 2. If a trail byte is a zero, the
                    ' walk jumps past it and never lands on it.
                    Dim i As Integer = 0
                    While i < byteArray.Length
                        If APIWrappers.IsDBCSLeadingByte(byteArray(i)) Then
                            i += 2
                        Else
                            i += 1
                        End If
                        ' drop trailing Null byte
                        If i = byteArray.Length - 1 AndAlso byteArray(i) = 0 Then
                            ' The zero is dropped only when the walk lands exactly on the last
                            ' index. For example, {&H41, &H42, &H43, 0} lands on index 3 and
                            ' shrinks to 3 bytes. After the shrink, i equals the new length,
                            ' so the loop ends.
                            ReDim Preserve byteArray(i - 1)
                        End If
                    End While
                End If

                ' convert from ANSI to Unicode
                byteArray = System.Text.Encoding.Convert(System.Text.Encoding.Default, System.Text.Encoding.Unicode, byteArray)
                If returnByteArray Then Return byteArray
            End If
            ' convert to string and let VB handle the rest of the conversion
            convType = convType And Not (VBA.VbStrConv.vbFromUnicode Or VBA.VbStrConv.vbUnicode)
            ' Both Unicode flags are cleared because the byte conversion above has already
            ' been done. The remaining flags, such as case conversions, go to VB.StrConv with
            ' localeID, so this path always returns a String.
            Return VB.StrConv(System.Text.Encoding.Unicode.GetString(byteArray), CType(convType, VB.VbStrConv), localeID)

        ElseIf value Is Nothing Then
            ' Nothing is treated as an empty string, so StrConv of Nothing never throws here.
            value = ""
        End If

        ' at this point, value is a string
        value = VB6SpecialMethods.GetDefaultMember6(value, New Object() {})
        Dim s As String = CType(value, String)
        ' Despite its name, ansiBytes holds the UTF-16LE bytes of s. With vbUnicode in a
        ' single-byte ANSI code page, "AB" gives 41 00 42 00. The trailing zero is dropped,
        ' and the result is three chars: "A", Chr(0), "B".
        Dim ansiBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(s)

        ' must convert a string

        If (convType And VBA.VbStrConv.vbFromUnicode) <> 0 Then
            ' convert from Unicode to ANSI
            Return EncodeStr6(ansiBytes, convType, localeID, returnByteArray)
        ElseIf (convType And VBA.VbStrConv.vbUnicode) <> 0 Then
            ' convert from ANSI to Unicode
            Return EncodeStr6(ansiBytes, convType, localeID, returnByteArray)
        Else
            ' just let VB handle the conversion
            Return VB.StrConv(s, CType(convType, VB.VbStrConv), localeID)
        End If
    End Function

    ' returns the result of an equality expression 
    Public Function Equal6(ByVal value1 As Object, ByVal value2 As Object) As Object
        ' Null is tested first, so Null against an object also returns DefaultNullValue6
        ' rather than a reference comparison.
        If VB6VariantMethods.IsNull6(value1) OrElse VB6VariantMethods.IsNull6(value2) Then
            Return DefaultNullValue6
        ElseIf Not VB6VariantMethods.IsObject6(value1) AndAlso Not VB6VariantMethods.IsObject6(value2) Then
            ' When both sides are non-objects, the Compare6 rules apply, so 10 = "10" is True
            ' and Empty = Empty is True. When either side is an object, reference identity
            ' decides.
            Return Compare6(value1, value2) = 0
        Else
            ' VB6 applies = to regular objects only, and it doesn't use defaultMember values
            Return (value1 Is value2)
        End If
    End Function

    '''<summary>Converts a value to a string, truncated at the first Null char; Nothing becomes an empty string.</summary>
    Public Function FixNullString0(ByVal value As Object) As String
        ' A byte array is decoded whole and is not cut at a zero char. Other values go through
        ' ToString and the String overload.
        value = VB6VariantMethods.GetVB6VariantValue(value)
        Dim bytes() As Byte = TryCast(value, Byte())
        If bytes IsNot Nothing Then
            Return VB6Support.ByteArrayToString6(bytes)
        ElseIf value Is Nothing Then
            Return ""
        Else
            Return VB6Support.FixNullString0(value.ToString)
        End If
    End Function

    '''<summary>Truncates a string at the first Null char; Nothing becomes an empty string.</summary>
    Public Function FixNullString0(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        Else
            ' truncate the string if necessary
            Dim pos As Integer = value.IndexOf(ChrW(0))
            ' Only the chars before the first Chr(0) are kept. "ab" & Chr(0) & "cd" gives
            ' "ab", and a string starting with Chr(0) gives "".
            If pos >= 0 Then
                value = value.Remove(pos)
            End If
            Return value
        End If
    End Function

    '''<summary>Returns an empty string if the value is Nothing.</summary>
    Public Function FixNullString6(ByVal value As String) As String
        Return If(value Is Nothing, "", value)
    End Function

    '''<summary>Replaces Nothing elements of a string array with empty strings.</summary>
    Public Function FixNullStringArray6(ByVal array() As String) As String()
        ' The array is changed in place and the same instance is returned.
        If array IsNot Nothing Then
            Dim length As Integer = array.Length
            For i As Integer = 0 To length - 1
                If array(i) Is Nothing Then array(i) = ""
            Next
        End If
        Return array
    End Function

    '''<summary>Returns an empty string if the value is Nothing, Null or Empty.</summary>
    Public Function FixNullValue6(ByVal value As Object) As Object
        ' Only Nothing, Null and Empty become ""; 0, False and "" come back unchanged.
        If value Is Nothing OrElse VB6VariantMethods.IsNull6(value) OrElse VB6VariantMethods.IsEmpty6(value) Then
            Return ""
        Else
            Return value
        End If
    End Function

    ''' <summary>
    ''' Changes the Bold propertye of the specified font.
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="value">True to set the bold property, False otherwise</param>
    ''' <remarks>This method is called to emulate the effect of changing the Bold property on 
    ''' a VB6 StdFont instance</remarks>
    Public Sub FontChangeBold6(ByRef font As Font, ByVal value As Boolean)
        ' Font objects are immutable, so the helper returns a new instance and the ByRef
        ' parameter carries it back. A control keeps its old font until this variable is
        ' assigned to it.
        font = SupportMethods.FontChangeBold(font, value)
    End Sub

    ''' <summary>
    ''' FontChangeBold6(ByRef font As Font, ByVal value As Object)
    ''' Changes the Bold propertye of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="value">A Boolean or Numeric value</param>
    Public Sub FontChangeBold6(ByRef font As Font, ByVal value As Object)
        ' CBool turns any nonzero number into True and 0 into False.
        FontChangeBold6(font, CBool(value))
    End Sub

    ''' <summary>
    ''' Changes the Bold propertye of the specified font. An instance of stdole.IFont passes the test for 
    ''' Font parameter.
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font or stdole.IFont</param>
    ''' <param name="value">A Boolean or Numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the Bold property on 
    ''' a VB6 StdFont instance</remarks>
    Public Sub FontChangeBold6(ByRef font As Object, ByVal value As Object)
        ' A System.Drawing.Font is changed directly. Any other object goes the IFont route
        ' below, and the IFont overloads for the other properties follow the same pattern.
        Dim drawingFont As Font = TryCast(font, Font)
        If drawingFont IsNot Nothing Then
            FontChangeBold6(drawingFont, CBool(value))
            font = drawingFont
        Else
            ' interop with IFont ActiveX objects
            drawingFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeBold6(drawingFont, CBool(value))
            font = AxHostSupport.GetIFontDispFromFont(drawingFont)
        End If
    End Sub

    ''' <summary>
    ''' Changes the GdiCharset propertye of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="charset">A byte or numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the GdiCharset  
    ''' property on a VB6 StdFont instance </remarks>
    Public Sub FontChangeGdiCharSet6(ByRef font As Font, ByVal charset As Byte)
        font = SupportMethods.FontChangeGdiCharSet(font, charset)
    End Sub

    ''' <summary>
    ''' Changes the GdiCharset propertye of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="charset">A byte or numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the GdiCharset  
    ''' property on a VB6 StdFont instance </remarks>
    Public Sub FontChangeGdiCharSet6(ByRef font As Font, ByVal charset As Object)
        ' CByte raises OverflowException outside 0 to 255 and rounds halves to even, so 2.5
        ' becomes 2.
        FontChangeGdiCharSet6(font, CByte(charset))
    End Sub

    ''' <summary>
    ''' Changes the GdiCharset propertye of the specified font. An instance of stdole.IFont passed the test for 
    ''' Font parameter.
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font or stdole.IFont</param>
    ''' <param name="charset">A byte or numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the GdiCharset 
    ''' property on a VB6 StdFont instance</remarks>
    Public Sub FontChangeGdiCharSet6(ByRef font As Object, ByVal charset As Object)
        Dim drawingFont As Font = TryCast(font, Font)
        If drawingFont IsNot Nothing Then
            FontChangeGdiCharSet6(drawingFont, CByte(charset))
            font = drawingFont
        Else
            ' interop with IFont ActiveX objects
            drawingFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeGdiCharSet6(drawingFont, CByte(charset))
            font = AxHostSupport.GetIFontDispFromFont(drawingFont)
        End If
    End Sub

    ''' <summary>
    ''' Changes the Italic property of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="value">A boolean or numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the Italic property 
    ''' on a VB6 StdFont instance</remarks>
    Public Sub FontChangeItalic6(ByRef font As Font, ByVal value As Boolean)
        font = SupportMethods.FontChangeItalic(font, value)
    End Sub

    ''' <summary>
    ''' Changes the Italic property of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="value">A boolean or numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the Italic property 
    ''' on a VB6 StdFont instance</remarks>
    Public Sub FontChangeItalic6(ByRef font As Font, ByVal value As Object)
        FontChangeItalic6(font, CBool(value))
    End Sub

    ''' <summary>
    ''' Changes the Italic property of the specified font. An instance of stdole.IFont passes the test for 
    ''' Font parameter.
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font or stdole.IFont</param>
    ''' <param name="value">A boolean or numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the Italic property 
    ''' on a VB6 StdFont instance</remarks>
    Public Sub FontChangeItalic6(ByRef font As Object, ByVal value As Object)
        ' interop with ActiveX font objects
        Dim drawingFont As Font = TryCast(font, Font)
        If drawingFont IsNot Nothing Then
            FontChangeItalic6(drawingFont, CBool(value))
            font = drawingFont
        Else
            drawingFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeItalic6(drawingFont, CBool(value))
            font = AxHostSupport.GetIFontDispFromFont(drawingFont)
        End If
    End Sub

    ''' <summary>
    ''' Changes the name property of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="name">A string value or a value castable to a string</param>
    Public Sub FontChangeName6(ByRef font As Font, ByVal name As Object)
        FontChangeName6(font, Functions.FixNullString(name))
    End Sub

    ''' <summary>
    ''' Changes the name property of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="name">A string value or a value castable to a string</param>
    Public Sub FontChangeName6(ByRef font As Font, ByVal name As String)
        font = SupportMethods.FontChangeName(font, name)
    End Sub

    ''' <summary>
    ''' Changes the name property of the specified font. An instance of stdole.IFont passes the test for 
    ''' Font parameter.
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font or stdole.IFont</param>
    ''' <param name="name">A string value or a value castable to a string</param>
    Public Sub FontChangeName6(ByRef font As Object, ByVal name As Object)
        ' interop with ActiveX font objects
        Dim drawingFont As Font = TryCast(font, Font)
        If drawingFont IsNot Nothing Then
            FontChangeName6(drawingFont, name)
            font = drawingFont
        Else
            drawingFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeName6(drawingFont, name)
            font = AxHostSupport.GetIFontDispFromFont(drawingFont)
        End If
    End Sub

    ''' <summary>
    ''' Changes the Size property of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="size">A numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the Size property 
    ''' on a VB6 StdFont instance</remarks>
    Public Sub FontChangeSize6(ByRef font As Font, ByVal size As Object)
        FontChangeSize6(font, CSng(size))
    End Sub

    ''' <summary>
    ''' Changes the Size property of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="size">A numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the Size property 
    ''' on a VB6 StdFont instance</remarks>
    Public Sub FontChangeSize6(ByRef font As Font, ByVal size As Single)
        font = SupportMethods.FontChangeSize(font, size)
    End Sub

    ''' <summary>
    ''' Changes the Size property of the specified font. An instance of stdole.IFont passes the test for 
    ''' Font parameter.
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font or stdole.IFont</param>
    ''' <param name="size">A byte or numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the Size property 
    ''' on a VB6 StdFont instance</remarks>
    Public Sub FontChangeSize6(ByRef font As Object, ByVal size As Object)
        ' interop with ActiveX font objects
        Dim drawingFont As Font = TryCast(font, Font)
        If drawingFont IsNot Nothing Then
            FontChangeSize6(drawingFont, CSng(size))
            font = drawingFont
        Else
            drawingFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeSize6(drawingFont, CSng(size))
            font = AxHostSupport.GetIFontDispFromFont(drawingFont)
        End If
    End Sub

    ''' <summary>
    ''' Changes the Strikeout property of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="value">True to set the strikeout property, False otherwise</param>
    ''' <remarks>This method is called to emulate the effect of changing the Strikeout property 
    ''' on a VB6 StdFont instance</remarks>
    Public Sub FontChangeStrikeout6(ByRef font As Font, ByVal value As Boolean)
        font = SupportMethods.FontChangeStrikeout(font, value)
    End Sub

    ''' <summary>
    ''' Changes the Strikeout property of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font</param>
    ''' <param name="value">A boolean or numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the Strikeout property 
    ''' on a VB6 StdFont instance</remarks>
    Public Sub FontChangeStrikeout6(ByRef font As Font, ByVal value As Object)
        FontChangeStrikeout6(font, CBool(value))
    End Sub

    ''' <summary>
    ''' Changes the Strikeout property of the specified font. An instance of stdole.IFont passes the test for 
    ''' Font parameter.
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font or stdole.IFont</param>
    ''' <param name="value">A boolean or numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the Strikeout property 
    ''' on a VB6 StdFont instance</remarks>
    Public Sub FontChangeStrikeout6(ByRef font As Object, ByVal value As Object)
        ' interop with ActiveX font objects
        Dim drawingFont As Font = TryCast(font, Font)
        If drawingFont IsNot Nothing Then
            FontChangeStrikeout6(drawingFont, CBool(value))
            font = drawingFont
        Else
            drawingFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeStrikeout6(drawingFont, CBool(value))
            font = AxHostSupport.GetIFontDispFromFont(drawingFont)
        End If
    End Sub

    ''' <summary>
    ''' Changes the Underline property of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="value">A boolean or numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the Underline property 
    ''' on a VB6 StdFont instance</remarks>
    Public Sub FontChangeUnderline6(ByRef font As Font, ByVal value As Boolean)
        font = SupportMethods.FontChangeUnderline(font, value)
    End Sub

    ''' <summary>
    ''' Changes the Underline property of the specified font. 
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font.Changed</param>
    ''' <param name="value">A boolean or numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the Underline property 
    ''' on a VB6 StdFont instance</remarks>
    Public Sub FontChangeUnderline6(ByRef font As Font, ByVal value As Object)
        FontChangeUnderline6(font, CBool(value))
    End Sub

    ''' <summary>
    ''' Changes the Underline property of the specified font. An instance of stdole.IFont passes the test for 
    ''' Font parameter.
    ''' </summary>
    ''' <param name="font">An instance of System.Drawing.Font or stdole.IFont</param>
    ''' <param name="value">A boolean or numeric value</param>
    ''' <remarks>This method is called to emulate the effect of changing the Underline property 
    ''' on a VB6 StdFont instance</remarks>
    Public Sub FontChangeUnderline6(ByRef font As Object, ByVal value As Object)
        ' interop with ActiveX font objects
        Dim drawingFont As Font = TryCast(font, Font)
        If drawingFont IsNot Nothing Then
            FontChangeUnderline6(drawingFont, CBool(value))
            font = drawingFont
        Else
            drawingFont = AxHostSupport.GetFontFromIFontDisp(font)
            FontChangeUnderline6(drawingFont, CBool(value))
            font = AxHostSupport.GetIFontDispFromFont(drawingFont)
        End If
    End Sub

    ''' <summary>freeze the font of controls that use the parent's font</summary>
    Public Sub FreezeControlsFont6(ByVal container As Control)
        For Each child As Control In container.Controls
            ' compare references
            If child.Font Is container.Font Then
                ' force a clone on the child
                child.Font = CType(container.Font.Clone, Font)
            End If
            ' recurse to children
            If child.HasChildren Then FreezeControlsFont6(child)
        Next
    End Sub

    ''' <summary>
    ''' Create a Visual Basic .NET Color object from a VB6 OLE color
    ''' </summary>
    Public Function FromOleColor6(ByVal value As Integer) As Color
        Return VB6Utils.FromOleColor(value)
    End Function

    ''' <summary>
    ''' Create a Visual Basic .NET Color object from a VB6 OLE color
    ''' </summary>
    Public Function FromOleColor6(ByVal value As Long) As Color
        Return FromOleColor6(VB6Utils.LongToInt(value))
    End Function

    ''' <summary>
    ''' Create a Visual Basic .NET Color object from a VB6 OLE color stored in a numeric Variant.
    ''' </summary>
    Public Function FromOleColor6(ByVal value As Object) As Color
        ' A Color passes through. Short, Integer and enum values go through CInt; other
        ' numeric values, including numeric strings, go through CLng and LongToInt.
        If TypeOf value Is Color Then
            Return DirectCast(value, Color)
        ElseIf TypeOf value Is Short OrElse TypeOf value Is Integer OrElse (value IsNot Nothing AndAlso value.GetType.IsEnum) Then
            Return FromOleColor6(CInt(value))
        ElseIf IsNumeric(value) Then
            Return FromOleColor6(CLng(value))
        Else
            ' Values that are not colors or numbers, such as "red", raise ArgumentException.
            Throw New ArgumentException("Invalid color value")
        End If
    End Function

    '''<summary>Creates a native VB6StdDataFormat object from a COM object.</summary>
    Public Function FromStdDataFormat6(ByVal comFormat As Object) As VB6StdDataFormat
        ' create a new instance
        Dim result As New VB6StdDataFormat
        ' The COM object is wrapped as it is and is not converted.
        result.InnerComObject = comFormat
        Return result
    End Function

    ''' <summary>
    ''' Returns a System.Drawing.Font object that represents the same font as the
    ''' specified stdole.IFont interface 
    ''' </summary>
    Public Function FromStdFont6(ByVal font As Object) As Font
        ' A System.Drawing.Font passes through unchanged, and Nothing gives Nothing.
        If font Is Nothing Then Return Nothing
        If TypeOf font Is Font Then Return DirectCast(font, Font)
        Return SupportMethods.IFontToFont(font)
    End Function

    ''' <summary>
    ''' Returns a System.Drawing.Image object that represents the same picture as the 
    ''' specified stdole.IPicture interface 
    ''' </summary>
    Public Function FromStdPicture6(ByVal pict As Object) As Image
        ' The checks run in order: Image passes through, Icon becomes a new Bitmap, and any
        ' other object is treated as an IPictureDisp.
        If pict Is Nothing Then
            Return Nothing
        ElseIf TypeOf pict Is Image Then
            ' this is a System.Drawing.Image object
            Return DirectCast(pict, Image)
        ElseIf TypeOf pict Is Icon Then
            ' turn to an image for compatibility reasons
            Return IconToBitmap6(pict)
        Else
            ' an IPictureDispImpl or IPictureDisp (documented) object
            ' first try to convert directly with the .NET Framework function
            Try
                ' Any exception here falls back to the reflection-based IPictureToImage.
                Return SupportMethods.IPictureDispToImage(pict)
            Catch
                ' this is not an IPictureDispImpl object --- try anyway using reflection
                Return SupportMethods.IPictureToImage(pict)
            End Try
        End If
    End Function

    ''' <summary>
    ''' VB6ControlCollection GetControlsCollection(IVB6ComponentContainer)
    ''' This method allows you to obtain the control collection of any control that 
    ''' supports the IVB6ComponentContainer interface (PictureBox, Form, UserControl)
    ''' </summary>
    Public Function GetControlsCollection(ByVal parent As IVB6ComponentContainer) As VB6ControlCollection
        Return parent.Controls6
    End Function

    ''' <summary>
    ''' Returns the Weight of a .NET font, i.e. 400 for regular font, 700 for bold fonts
    ''' </summary>
    <Obsolete("The Font.Weight property isn't supported. This method always returns 400 for regular fonts or 700 for bold fonts.")> _
    Public Function GetFontWeight6(ByVal font As Font) As Short
        ' Only two weights exist here: any bold style reports 700 and every other style
        ' reports 400.
        If (font.Style And FontStyle.Bold) = 0 Then
            Return 400
        Else
            Return 700
        End If
    End Function

    ' return the value of a Byte, Integer, Long, Single or Double Object
    ' and also manages String objects containing numbers according to VB6 rules
    ' but VB6 manages up to Double
    Private Function GetNumericValue(ByVal value As Object) As Double
        value = VB6VariantMethods.GetVB6VariantValue(value)
        If TypeOf value Is String Then
            ' NumberStyles.Number accepts group separators, a decimal point, a leading or
            ' trailing sign and surrounding blanks in the current culture. "1,234.5" in an
            ' English culture gives 1234.5. An exponent such as "1E3" or a currency symbol
            ' raises FormatException.
            Return Double.Parse(value.ToString, NumberStyles.Number, Globalization.CultureInfo.CurrentCulture)
        Else
            ' CDbl follows Visual Basic rules, so True compares as -1 and False as 0.
            Return CDbl(value)
        End If
    End Function

    '''<summary>Returns the native handle for an image or icon (stored in the Picture property of PictureBox controls)</summary>
    Public Function GetPictureHandle6(ByVal icon As Icon) As Integer
        ' A Nothing icon gives a handle of 0.
        If icon IsNot Nothing Then
            Return icon.Handle.ToInt32
        Else
            Return 0
        End If
    End Function

    '''<summary>Returns the native handle for an image or icon (stored in the Picture property of PictureBox controls)</summary>
    Public Function GetPictureHandle6(ByVal image As Image) As Integer
        If image Is Nothing Then
            Return 0
        Else
            ' The method lookup on the internal System.Drawing type runs once; later calls
            ' reuse the cached MethodInfo.
            If _getHandleMethodInfo Is Nothing Then
                ' use reflection to get the GetHandle method of the IPicture interface
                _getHandleMethodInfo = GetType(Bitmap).Assembly.GetType("System.Drawing.SafeNativeMethods+IPicture").GetMethod("GetHandle", BindingFlags.Instance Or BindingFlags.Public)
            End If

            ' get an IPicture object from the Image
            Dim pict As Object = SupportMethods.ImageToIPicture(image)
            ' get the handle
            Return CType(_getHandleMethodInfo.Invoke(pict, Nothing), IntPtr).ToInt32
        End If
    End Function

    '''<summary>Returns the native handle for an image (stored in the Picture property of PictureBox controls)</summary>
    Public Function GetPictureHandle6(ByVal image As Object) As Integer
        If image Is Nothing Then
            Return 0
        ElseIf TypeOf image Is Icon Then
            ' Icons use their own handle. Every other value is cast to Image, so other types
            ' raise InvalidCastException.
            Return GetPictureHandle6(DirectCast(image, Icon))
        Else
            Return GetPictureHandle6(DirectCast(image, Image))
        End If
    End Function

    ''' <summary>ImageType for the specified instance of System.Drawing.Image</summary>
    Public Function GetPictureType6(ByVal image As Image) As VBRUN.PictureTypeConstants
        ' MemoryBmp covers bitmaps created in code rather than loaded from a file. PNG, JPEG
        ' and GIF images give vbPicTypeNone.
        If image.RawFormat.Equals(Imaging.ImageFormat.Bmp) OrElse image.RawFormat.Equals(Imaging.ImageFormat.MemoryBmp) Then
            Return VBRUN.PictureTypeConstants.vbPicTypeBitmap
        ElseIf image.RawFormat.Equals(Imaging.ImageFormat.Icon) Then
            Return VBRUN.PictureTypeConstants.vbPicTypeIcon
        ElseIf image.RawFormat.Equals(Imaging.ImageFormat.Wmf) Then
            Return VBRUN.PictureTypeConstants.vbPicTypeMetafile
        ElseIf image.RawFormat.Equals(Imaging.ImageFormat.Emf) Then
            Return VBRUN.PictureTypeConstants.vbPicTypeEMetafile
        Else
            Return VBRUN.PictureTypeConstants.vbPicTypeNone
        End If
    End Function

    ''' <summary>ImageType for the specified instance of System.Drawing.Image</summary>
    Public Function GetPictureType6(ByVal image As Object) As VBRUN.PictureTypeConstants
        Return GetPictureType6(DirectCast(image, Image))
    End Function

    ''' <summary>
    ''' This returns Object because the result can be DefaultNullValue6 instead of a Boolean.
    ''' Null is checked before Compare6 runs, and LessThan6, LessEqual6 and GreaterThan6 follow
    ''' the same pattern.
    ''' </summary>
    Public Function GreaterEqual6(ByVal value1 As Object, ByVal value2 As Object) As Object
        If Not VB6VariantMethods.IsNull6(value1) AndAlso Not VB6VariantMethods.IsNull6(value2) Then
            Return Compare6(value1, value2) >= 0
        Else
            Return DefaultNullValue6
        End If
    End Function

    Public Function GreaterThan6(ByVal value1 As Object, ByVal value2 As Object) As Object
        If Not VB6VariantMethods.IsNull6(value1) AndAlso Not VB6VariantMethods.IsNull6(value2) Then
            Return Compare6(value1, value2) > 0
        Else
            Return DefaultNullValue6
        End If
    End Function

    '''<summary>Returns a bitmap equivalent of an icons (convering alpha-channel Pngs)</summary>
    Public Function IconToBitmap6(ByVal image As Object) As Bitmap
        ' ToBitmap creates a new Bitmap on every call. A Bitmap passes through, and anything
        ' else gives Nothing.
        Dim icon As Icon = TryCast(image, Icon)
        If icon IsNot Nothing Then
            Return icon.ToBitmap
        Else
            Return TryCast(image, Bitmap)
        End If
    End Function

    ''' <summary>
    ''' Initialize a one-dimension array, leaving extra items empty
    ''' </summary>
    Public Sub InitializeArray6(Of T As New)(ByRef array() As T)
        ' The array is replaced by a new one with the same upper bounds, so existing contents
        ' are not kept. A Nothing array fails on GetUpperBound.
        InitializeArray6(array, array.GetUpperBound(0))
    End Sub

    ''' <summary>
    ''' Initialize a two-dimension array, leaving extra items empty
    ''' </summary>
    Public Sub InitializeArray6(Of T As New)(ByRef array(,) As T)
        InitializeArray6(array, array.GetUpperBound(0), array.GetUpperBound(1))
    End Sub

    ''' <summary>
    ''' Initialize a three-dimension array, leaving extra items empty
    ''' </summary>
    Public Sub InitializeArray6(Of T As New)(ByRef array(,,) As T)
        InitializeArray6(array, array.GetUpperBound(0), array.GetUpperBound(1), array.GetUpperBound(2))
    End Sub

    ''' <summary>
    ''' Initialize a one-dimension array, leaving extra items empty
    ''' </summary>
    Public Sub InitializeArray6(Of T As New)(ByRef array() As T, ByVal ubound As Integer)
        ' The lower bound is 0, so an ubound of 4 gives 5 elements.
        array = VB6ArrayMethods.CreateArray6(Of T)(0, ubound)
    End Sub

    ''' <summary>
    ''' Initialize a two-dimension array, leaving extra items empty
    ''' </summary>
    Public Sub InitializeArray6(Of T As New)(ByRef array(,) As T, ByVal ubound As Integer, ByVal ubound2 As Integer)
        array = VB6ArrayMethods.CreateArray6(Of T)(0, ubound, 0, ubound2)
    End Sub

    ''' <summary>
    ''' Initialize a three-dimension array, leaving extra items empty
    ''' </summary>
    Public Sub InitializeArray6(Of T As New)(ByRef array(,,) As T, ByVal ubound As Integer, ByVal ubound2 As Integer, ByVal ubound3 As Integer)
        array = VB6ArrayMethods.CreateArray6(Of T)(0, ubound, 0, ubound2, 0, ubound3)
    End Sub

    ''' <summary>IsRecursiveMethodCall6() As Boolean
    ''' Returns true of the caller's method is being called recursively
    ''' </summary>
    Public Function IsRecursiveMethodCall6() As Boolean
        ' Frame 0 is this function and frame 1 is its caller. Any deeper frame running the
        ' same method means recursion, including indirect recursion such as A calling B
        ' calling A.
        Dim st As New StackTrace
        ' get the method info of the current method
        Dim currentMethod As MethodBase = st.GetFrame(1).GetMethod()
        Dim count As Integer = st.FrameCount - 1
        ' loop thru all other frames, but exit soon when method is found
        For i As Integer = 2 To count
            If currentMethod Is st.GetFrame(i).GetMethod Then Return True
        Next
        Return False
    End Function

    ''' <summary>IsRunningVB6() As Boolean
    ''' Return True if the program is executed inside the VB IDE</summary>
    Public Function IsRunningVB6() As Boolean
        ' This always returns False.
        Return False
    End Function

    Public Function LessEqual6(ByVal value1 As Object, ByVal value2 As Object) As Object
        If Not VB6VariantMethods.IsNull6(value1) AndAlso Not VB6VariantMethods.IsNull6(value2) Then
            Return Compare6(value1, value2) <= 0
        Else
            Return DefaultNullValue6
        End If
    End Function

    Public Function LessThan6(ByVal value1 As Object, ByVal value2 As Object) As Object
        If Not VB6VariantMethods.IsNull6(value1) AndAlso Not VB6VariantMethods.IsNull6(value2) Then
            Return Compare6(value1, value2) < 0
        Else
            Return DefaultNullValue6
        End If
    End Function

    Public Function NotEqual6(ByVal value1 As Object, ByVal value2 As Object) As Object
        If VB6VariantMethods.IsNull6(value1) OrElse VB6VariantMethods.IsNull6(value2) Then
            Return DefaultNullValue6
        ElseIf Not VB6VariantMethods.IsObject6(value1) AndAlso Not VB6VariantMethods.IsObject6(value2) Then
            Return Compare6(value1, value2) <> 0
        Else
            ' VB6 applies <> to regular objects only, and it doesn't use defaultMember values
            Return (value1 IsNot value2)
        End If
    End Function

    '''<summary>Returns a reference to the object identified by the specified ObjPtr</summary>
    Public Function ObjectFromPtr6(ByVal ptr As Integer, Optional ByVal throwIfNotFound As Boolean = True) As Object
        ' An ID that was never issued, or whose object has been collected, throws
        ' ApplicationException. With throwIfNotFound False it returns Nothing instead.
        Dim wr As WeakReference = Nothing
        ' look up the Weak reference
        If _objectRefs.TryGetValue(ptr, wr) AndAlso wr.Target IsNot Nothing Then
            Return wr.Target
        ElseIf throwIfNotFound Then
            ' reference not found
            Throw New ApplicationException("Object not found")
        Else
            Return Nothing
        End If
    End Function

    '''<summary>Returns an unique ID that can be used to distinguish VB6 objects (an analogous WeakReference class is available)</summary>
    Public Function ObjectPtr6(ByVal obj As Object, Optional ByVal forceGC As Boolean = False) As Integer
        ' this method should not be used, but it can be handy to debug your applications

        ' verify that the ObjectRefs are alive
        If forceGC Then
            ' The collection runs first so that objects reachable only through these weak
            ' references are cleared before the dead entries are looked for.
            System.GC.Collect()
            ' Dead keys are gathered first and removed afterwards, because removing entries
            ' from a Dictionary while enumerating it throws InvalidOperationException.
            Dim deadKeys As New List(Of Integer)
            For Each item As KeyValuePair(Of Integer, WeakReference) In _objectRefs
                If item.Value.Target Is Nothing Then deadKeys.Add(item.Key)
            Next
            ' remove all dead weak references
            For Each key As Integer In deadKeys
                _objectRefs.Remove(key)
            Next

            ' if the dictionary is empty, clear _objectId too
            If _objectRefs.Count = 0 Then _objectID = 4096
        End If

        ' try to locate object in the Dictionary of weak references
        For Each item As KeyValuePair(Of Integer, WeakReference) In _objectRefs
            ' The lookup compares by reference, so a live object always gets back the ID it
            ' was first given. The search scans every entry, so the cost grows with the number
            ' of objects tracked.
            If item.Value.Target Is obj Then Return item.Key
        Next

        ' The counter is advanced before use, so IDs run 4104, 4112, 4120 and so on. Once the
        ' counter has been reset to 4096 by a forceGC call that empties the dictionary, the
        ' same IDs are issued again, and an ID kept from before the reset can then map to a
        ' different object.
        _objectID += 8
        ' add a weak reference to Dictionary
        _objectRefs.Add(_objectID, New WeakReference(obj))
        Return _objectID
    End Function

    '''<summary>Release the hDC of the embedded PictureBox</summary>
    Public Sub ReleaseHdc6(ByVal ParamArray controls() As Object)
        ' Items are processed in order, so those before an invalid item are already released
        ' when the exception is raised. Nothing also reaches the Else branch.
        For Each o As Object In controls
            If TypeOf o Is VB6Form Then
                DirectCast(o, VB6Form).ReleaseHdc()
            ElseIf TypeOf o Is VB6PictureBox Then
                DirectCast(o, VB6PictureBox).ReleaseHdc()
            ElseIf TypeOf o Is VB6UserControl Then
                DirectCast(o, VB6UserControl).ReleaseHdc()
            Else
                Throw New ArgumentException("Invalid control type")
            End If
        Next
    End Sub

    ''' <summary>Sets the Bold property of the specified font according to the VB6 Font.Weight property</summary>
    <Obsolete("The Font.Weight property isn't supported. This method affects sets Bold property to False if value is 400 or lower, or sets the Bold property to True if value is 700 or higher.")> _
    Public Sub SetFontWeight6(ByRef font As Font, ByVal value As Short)
        SetFontWeightCore(font, value)
    End Sub

    ''' <summary>Sets the Bold property of the specified font according to the VB6 Font.Weight property</summary>
    <Obsolete("The Font.Weight property isn't supported. This method affects sets Bold property to False if value is 400 or lower, or sets the Bold property to True if value is 700 or higher.")> _
    Public Sub SetFontWeight6(ByRef font As Font, ByVal value As Object)
        ' CType to Short raises OverflowException above 32767.
        SetFontWeightCore(font, CType(value, Short))
    End Sub

    Friend Sub SetFontWeightCore(ByRef font As Font, ByVal value As Short)
        ' Weights from 401 to 699 leave Bold as it is; 600 on a bold font stays bold. The font
        ' instance is replaced only when Bold actually changes.
        If font.Bold AndAlso value <= 400 Then
            FontChangeBold6(font, False)
        ElseIf Not font.Bold AndAlso value >= 700 Then
            FontChangeBold6(font, True)
        End If
    End Sub

    ''' <summary>
    ''' We can't use the standard VB6 Win32-based technique to assign the ActiveConnection property of 
    ''' Recordset objects because .NET doesn't understand VB6 Variants (which can contain either a string 
    ''' or an object). So we need to use Late Binding via the method below. Luckily, this is also a 
    ''' faster technique in most cases because COM is no longer involved. 
    ''' </summary>
    Public Sub SetRecordsetActiveConnection6(ByVal rsObj As Object, ByVal connectionValue As Object)
        ' A string is assigned with Let as a plain value. Anything else, including Nothing, is
        ' assigned with Set as an object reference.
        If Not connectionValue Is Nothing AndAlso TypeOf connectionValue Is String Then
            CallByName(rsObj, "ActiveConnection", CallType.Let, connectionValue.ToString())
        Else
            CallByName(rsObj, "ActiveConnection", CallType.Set, connectionValue)
        End If
    End Sub

    ''' <summary>
    ''' We can't use the standard VB6 Win32-based technique to assign the ActiveConnection property of 
    ''' Recordset objects because .NET doesn't understand VB6 Variants (which can contain either a string 
    ''' or an object). So we need to use Late Binding via the method below. Luckily, this is also a 
    ''' faster technique in most cases because COM is no longer involved. 
    ''' </summary>
    Public Sub SetRecordsetSource6(ByVal rsObj As Object, ByVal sourceValue As Object)
        ' The same Let and Set split applies to Source: strings by Let, everything else by
        ' Set.
        If Not sourceValue Is Nothing AndAlso TypeOf sourceValue Is String Then
            CallByName(rsObj, "Source", CallType.Let, sourceValue.ToString())
        Else
            CallByName(rsObj, "Source", CallType.Set, sourceValue)
        End If
    End Sub

    '''<summary>Manages the complex logic for changing the TabIndex property of a control</summary>
    Public Sub SetTabIndex6(ByVal control As Object, ByVal newTabIndex As Integer, Optional ByVal setFocusNow As Boolean = False)
        SetTabIndex6(DirectCast(control, Control), newTabIndex, setFocusNow)
    End Sub

    '''<summary>Manages the complex logic for changing the TabIndex property of a control</summary>
    Public Sub SetTabIndex6(ByVal control As Control, ByVal newTabIndex As Integer, Optional ByVal setFocusNow As Boolean = False)
        ' do nothing if new and old are equal
        Dim oldTabIndex As Integer = control.TabIndex
        ' When the index is unchanged, nothing is shifted and focus is not moved.
        If oldTabIndex = newTabIndex Then Exit Sub

        ' adjust the TabIndex property of all the other controls
        For Each ctl As Control In control.Parent.Controls
            ' When the control moves down, the controls in between move up by one. With
            ' indexes 0, 1, 2, 3, moving 3 to 1 turns 1 and 2 into 2 and 3. Moving 1 to 3
            ' turns 2 and 3 into 1 and 2. The moved control itself is excluded by both ranges,
            ' and control.Parent must not be Nothing.
            If newTabIndex < oldTabIndex Then
                If ctl.TabIndex >= newTabIndex AndAlso ctl.TabIndex < control.TabIndex Then
                    ctl.TabIndex += 1
                End If
            ElseIf ctl.TabIndex > oldTabIndex AndAlso ctl.TabIndex <= newTabIndex Then
                ctl.TabIndex -= 1
            End If
        Next
        ' change tab index and set focus
        control.TabIndex = newTabIndex
        If setFocusNow Then control.Focus()
    End Sub

    ''' <summary>This is the Form object we return in SplashScreen.Show</summary>
    Public Function SplashScreenBugFix6() As Form
        ' this bug fix takes advantage of the fact that, while a window is created,
        ' it keeps receiving messages so we can still run code from the constructor
        Dim f As New Form
        ' Opacity is set before Show, so the form is never painted visibly. The returned form
        ' stays open until the caller closes it.
        f.Opacity = 0.0 ' make it invisible
        f.ShowInTaskbar = False ' don't show in taskbar
        f.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        f.Show()
        Return f
    End Function

    ''' <summary>Convert from Unicode String back to byte array</summary>
    Public Function StringToByteArray6(ByVal value As Object) As Byte()
        Dim bytes() As Byte = TryCast(value, Byte())
        If bytes IsNot Nothing Then
            Return bytes
        ElseIf value IsNot Nothing Then
            ' A non-string value is converted with ToString first, so the number 12 gives the
            ' bytes of "12". A byte array is returned as the same instance.
            Return StringToByteArray6(value.ToString)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>Convert from Unicode String back to byte array</summary>
    Public Function StringToByteArray6(ByVal text As String) As Byte()
        ' Each char becomes its low byte followed by its high byte. "AB" gives {&H41, 0, &H42,
        ' 0}, and an empty string gives an empty array. This is the inverse of
        ' ByteArrayToString6 for even-length arrays.
        Dim returnData(text.Length * 2 - 1) As Byte
        Dim j As Integer = 0
        For i As Integer = 0 To text.Length - 1
            Dim ch As Integer = AscW(text(i))
            returnData(j) = CByte(ch And &HFF)
            returnData(j + 1) = CByte(ch >> 8)
            j += 2
        Next
        Return returnData
    End Function

    ''' <summary>
    ''' Create a VB6 OLE Color code from a Visual Basic .NET Color object
    ''' </summary>
    Public Function ToOleColor6(ByVal value As Color) As Integer
        ' this is the master function
        Return VB6Utils.ToOleColor(value)
    End Function

    ''' <summary>
    ''' Create a VB6 OLE Color code from a Visual Basic .NET Color object or a numeric value
    ''' </summary>
    Public Function ToOleColor6(ByVal value As Object) As Integer
        If TypeOf value Is Color Then
            Return ToOleColor6(DirectCast(value, Color))
        ElseIf IsNumeric(value) Then
            ' The value is converted with CInt and not masked, so 1.5 becomes 2 and &HFFFFFFFF
            ' held in a Long raises OverflowException.
            Return CInt(value)
        Else
            Throw New ArgumentException("Invalid color value")
        End If
    End Function

    '''<summary>Create an instance of stdole.IDataFormat from an instance of VB6StdDataFormat</summary>
    Public Function ToStdDataFormat6(ByVal netFormat As VB6StdDataFormat) As Object
        Return netFormat.InnerComObject
    End Function

    '''<summary>Create an instance of stdole.IFont from an instance of System.Drawing.Font</summary>
    Public Function ToStdFont6(ByVal font As Font) As Object
        If font IsNot Nothing Then
            Return SupportMethods.FontToIFont(font)
        Else
            Return Nothing
        End If
    End Function

    '''<summary>Create an instance of stdole.IFont from an instance of System.Drawing.Font</summary>
    Public Function ToStdFont6(ByVal font As Object) As Object
        Return VB6Support.ToStdFont6(CType(font, System.Drawing.Font))
    End Function

    '''<summary>Create an instance of stdole.IPictureDisp from a System.Drawing.Icon</summary>
    Public Function ToStdPicture6(ByVal icon As Icon) As Object
        Return SupportMethods.IconToIPicture(icon)
    End Function

    '''<summary>Create an instance of stdole.IPictureDisp from a System.Drawing.Image</summary>
    ' this is used by all PictureBox related controls
    Public Function ToStdPicture6(ByVal image As Image) As Object
        ' return an IPictureDispImpl object
        If image Is Nothing Then Return Nothing
        Try
            Return SupportMethods.ImageToIPictureDisp(image)
        Catch
            ' Any exception from the direct conversion falls back to the IPicture conversion.
            Return SupportMethods.ImageToIPicture(image)
        End Try
    End Function

    ''' <summary>
    ''' ToStdPicture6(ByVal image As Object) As Object
    ''' The ToStdPicture6 method operates on objects, and dispatches to different specialized implementations
    ''' </summary>
    Public Function ToStdPicture6(ByVal image As Object) As Object
        ' Cursor is tested before Icon. Nothing matches neither test, becomes a Nothing Image,
        ' and returns Nothing. Other types raise InvalidCastException.
        If TypeOf image Is Cursor Then
            Return ToStdPicture6(CType(image, Cursor))
        ElseIf TypeOf image Is Icon Then
            Return ToStdPicture6(CType(image, Icon))
        Else
            Return ToStdPicture6(CType(image, Image))
        End If
    End Function

    '''<summary>Create an instance of stdole.IPictureDisp from a System.Windows.Forms.Cursor</summary>
    Public Function ToStdPicture6(ByVal cursor As Cursor) As Object
        Return SupportMethods.CursorToIPicture(cursor)
    End Function

    ' return True if the type *or* one of its member variables must be considered for deep cloning
    Private Function TypeRequiresDeepCloning(ByVal type As Type) As Boolean
        ' Primitives, DateTime, Decimal and Guid are copied by value, so a shallow Clone
        ' already separates them.
        If type.IsPrimitive _
                OrElse type Is GetType(DateTime) _
                OrElse type Is GetType(Decimal) _
                OrElse type Is GetType(Guid) Then
            ' primitive and immutable value types don't need deep cloning
            Return False
        ElseIf type.IsArray OrElse (type.IsValueType AndAlso GetType(ICloneable).IsAssignableFrom(type)) Then
            ' Arrays and cloneable value types need deep cloning. For example, for Integer()()
            ' the element type Integer() is an array, so each row is cloned. Strings and other
            ' reference types fall through to shallow cloning.
            Return True
        Else
            ' reference types are meant to be considered through shallow cloning
            Return False
        End If
    End Function

    ''' <summary>
    ''' UpdateBoundControls6(ByVal data, ByVal raiseRepositionEvent As Boolean)
    ''' Update all bound TextBox, Label, CheckBox, and OLE container controls.
    ''' </summary>
    Public Sub UpdateBoundControls6(ByVal data As VB6Data, Optional ByVal raiseRepositionEvent As Boolean = False)
        data.UpdateControls(raiseRepositionEvent)
    End Sub

    ''' <summary>
    ''' UpdateBoundControls6(ByVal data, ByVal raiseRepositionEvent As Boolean)
    ''' Update all bound TextBox, Label, CheckBox, and OLE container controls.
    ''' </summary>
    Public Sub UpdateBoundControls6(ByVal data As VB6RemoteData, Optional ByVal raiseRepositionEvent As Boolean = False)
        data.UpdateControls(raiseRepositionEvent)
    End Sub

    ''' <summary>
    ''' UpdateBoundControls6(ByVal data, ByVal raiseRepositionEvent As Boolean)
    ''' Update all bound TextBox, Label, CheckBox, and OLE container controls.
    ''' </summary>
    Public Sub UpdateBoundControls6(ByVal data As Object, Optional ByVal raiseRepositionEvent As Boolean = False)
        ' Only VB6Data and VB6RemoteData are accepted; any other value, including Nothing,
        ' raises ArgumentException.
        If TypeOf data Is VB6Data Then
            UpdateBoundControls6(DirectCast(data, VB6Data), raiseRepositionEvent)
        ElseIf TypeOf data Is VB6RemoteData Then
            UpdateBoundControls6(DirectCast(data, VB6RemoteData), raiseRepositionEvent)
        Else
            Throw New ArgumentException("Unsupported data control")
        End If
    End Sub

    ''' <summary>
    ''' Short Weekday(DateTime dateValue, Optional int firstDayOfWeek = 1)
    ''' returns the day of the week as a number from 1 to 7
    ''' </summary>
    Public Function Weekday6(ByVal dateValue As DateTime, Optional ByVal firstDayOfWeek As Integer = VB.FirstDayOfWeek.Sunday) As Short
        ' With the default Sunday start, a Monday gives 2; with a Monday start it gives 1.
        Return CShort(VB.Weekday(dateValue, CType(firstDayOfWeek, VB.FirstDayOfWeek)))
    End Function

    ''' <summary>the value returned by all relational operator when one or both arguments are Null</summary>
    Public Property DefaultNullValue6() As Object
        Get
            ' This is one module-wide value shared by every thread, and changing it changes
            ' the result of every relational call that meets Null. It starts as False.
            Return _DefaultNullValue6
        End Get
        Set(value As Object)
            _DefaultNullValue6 = value
        End Set
    End Property

    ''' <summary>
    ''' Each thread has its own flag, starting as False. The property reads and writes only the
    ''' calling thread's copy.
    ''' </summary>
    <ThreadStatic()> _
    Private t_isMsgBoxActive As Boolean

    ''' <summary>
    ''' True if there is an active MsgBox call. It's a thread-safe property.
    ''' </summary>
    Public Property IsMsgBoxActive As Boolean
        Get
            Return t_isMsgBoxActive
        End Get
        Set(value As Boolean)
            t_isMsgBoxActive = value
        End Set
    End Property
End Module
