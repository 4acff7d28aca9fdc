' Adds array-bound lookup, generic conversion helpers, IConvertible forwarding and a late-bound
' default indexer to the VB6Variant structure. ConvertToType and ConvertFromType carry conversions
' between variants and arbitrary types, and the CType operators of wrapper classes such as
' VB6AmbientProperties call them. The default Item property turns up to eleven index arguments
' into a CallByName get or let on the wrapped value. Before that call, EvalArgumentCount replaces
' missing-argument markers and sets how many trailing arguments are passed. The StrToDbl overloads
' route strings through a check that rejects True and False text before numeric conversion.
#Region " Imports "

Imports System.Collections.Generic
Imports System.EventArgs
Imports System.Reflection

#End Region

Partial Public Structure VB6Variant
    Implements System.Collections.IEnumerable
    Implements IConvertible

    ''' <summary>
    ''' rank is VB's one-based dimension number while GetUpperBound counts from zero, hence rank -
    ''' 1. For an array declared (2, 4), UBound(2) returns GetUpperBound(1) = 4. A rank outside the
    ''' array's dimensions makes GetUpperBound throw IndexOutOfRangeException.
    ''' </summary>
    Public Function UBound(Optional ByVal rank As Integer = 1) As Integer
        Dim innerArray As Array = GetInnerArray()
        Return innerArray.GetUpperBound(rank - 1)
    End Function

    ''' <summary>
    ''' Separates two failures. A variant that is not an array, or is Missing, reports TypeMismatch.
    ''' One flagged as an array whose Value is not an Array instance reports SubscriptOutOfRange.
    ''' </summary>
    Private Function GetInnerArray() As Array
        If Not IsArray OrElse IsMissing Then VB6Errors.TypeMismatch(Nothing)

        Dim result As Array = TryCast(Value, Array)
        If result Is Nothing Then VB6Errors.SubscriptOutOfRange(Nothing)

        Return result
    End Function

    ' Convert methods, implicit conversions don't work for generic T

    Public Shared Function ConvertToType(Of T)(ByVal var As VB6Variant) As T
        ' An Empty variant that was explicitly created, or a Null one, has no object to convert,
        ' so it reports ObjectRequired instead of attempting the cast.
        If (var.IsEmpty AndAlso var.ExplicitlyCreated) OrElse var.IsNull Then
            VB6Errors.ObjectRequired(Nothing)
        End If

        ' Any failure of the runtime cast, such as a variant holding a String requested as a Form,
        ' is reported as TypeMismatch through VB6Errors.
        Try
            Return CType(var.Value, T)
        Catch
            VB6Errors.TypeMismatch(Nothing)
            Return Nothing
        End Try
    End Function

    Public Shared Function ConvertFromType(Of T)(ByVal obj As T) As VB6Variant
        Return New VB6Variant(obj)
    End Function

    Public Function Clone() As VB6Variant
        ' CObj boxes a copy of this structure, and that copy is what the constructor receives, so
        ' Clone works from a snapshot of the current value.
        Return New VB6Variant(CObj(Me))
    End Function

#Region "StrToDbl"

    Private Shared Function StrToDbl(ByVal var As VB6Variant) As Double
        ' String variants go through the String overload so the True/False check applies; every
        ' other VarType goes straight to CDbl6.
        If var.VarType = VariantType.String Then
            Return StrToDbl(var.Value.ToString)
        Else
            Return VB6Methods.CDbl6(var)
        End If
    End Function
    Private Shared Function StrToDbl(ByVal obj As Object) As Double
        ' Same split for a plain object: TryCast picks out strings. Because s.ToString is typed
        ' String, the call binds to the String overload rather than back to this one.
        Dim s As String = TryCast(obj, String)
        If s IsNot Nothing Then
            Return StrToDbl(s.ToString)
        Else
            Return VB6Methods.CDbl6(obj)
        End If
    End Function

    Private Shared Function StrToDbl(ByVal value As String) As Double
        ' The compare ignores case, so "true", "TRUE" and "False" all report TypeMismatch before
        ' CDbl6 sees them. Other text, including numeric strings such as "1.5", is passed on
        ' unchanged.
        If String.Compare(value, "True", True) = 0 OrElse String.Compare(value, "False", True) = 0 Then
            VB6Errors.TypeMismatch(Nothing)
        End If
        Return VB6Methods.CDbl6(value)
    End Function

    Private Shared Sub CheckTrueFalseString(ByVal var As VB6Variant)
        ' Applies the same True/False rejection without converting, and only to String variants
        ' with a non-Nothing Value; anything else passes with no error.
        If var.VarType = VariantType.String AndAlso var.Value IsNot Nothing Then
            Dim str As String = var.Value.ToString
            If String.Compare(str, "True", True) = 0 OrElse String.Compare(str, "False", True) = 0 Then
                VB6Errors.TypeMismatch(Nothing)
            End If
        End If
    End Sub
#End Region

#Region "IConvertible"

    Private ReadOnly Property IConvertibleValue() As IConvertible
        Get
            ' TryCast yields Nothing when the wrapped value does not implement IConvertible, for
            ' example an array or a form.
            Return TryCast(Value, IConvertible)
        End Get
    End Property

    Private Function System_IConvertible_GetTypeCode() As System.TypeCode Implements System.IConvertible.GetTypeCode
        ' Null, Empty and non-convertible contents all report TypeCode.Object, so callers such as
        ' Convert treat them as objects rather than as a primitive type.
        If Not IsNull AndAlso Not IsEmpty AndAlso IConvertibleValue IsNot Nothing Then Return IConvertibleValue.GetTypeCode
        Return TypeCode.Object
    End Function

    Private Function System_IConvertible_ToBoolean(ByVal provider As IFormatProvider) As Boolean Implements System.IConvertible.ToBoolean
        ' The conversion members apply no Null or Empty check of their own. Each forwards to the
        ' wrapped value with the caller's provider, so results and exceptions come from that
        ' value's IConvertible implementation.
        Return IConvertibleValue.ToBoolean(provider)
    End Function

    Private Function System_IConvertible_ToByte(ByVal provider As IFormatProvider) As Byte Implements System.IConvertible.ToByte
        Return IConvertibleValue.ToByte(provider)
    End Function

    Private Function System_IConvertible_ToChar(ByVal provider As IFormatProvider) As Char Implements System.IConvertible.ToChar
        Return IConvertibleValue.ToChar(provider)
    End Function

    Private Function System_IConvertible_ToDateTime(ByVal provider As IFormatProvider) As Date Implements System.IConvertible.ToDateTime
        Return IConvertibleValue.ToDateTime(provider)
    End Function

    Private Function System_IConvertible_ToDecimal(ByVal provider As IFormatProvider) As Decimal Implements System.IConvertible.ToDecimal
        Return IConvertibleValue.ToDecimal(provider)
    End Function

    Private Function System_IConvertible_ToDouble(ByVal provider As IFormatProvider) As Double Implements System.IConvertible.ToDouble
        Return IConvertibleValue.ToDouble(provider)
    End Function

    Private Function System_IConvertible_ToInt16(ByVal provider As IFormatProvider) As Short Implements System.IConvertible.ToInt16
        Return IConvertibleValue.ToInt16(provider)
    End Function

    Private Function System_IConvertible_ToInt32(ByVal provider As IFormatProvider) As Integer Implements System.IConvertible.ToInt32
        Return IConvertibleValue.ToInt32(provider)
    End Function

    Private Function System_IConvertible_ToInt64(ByVal provider As IFormatProvider) As Long Implements System.IConvertible.ToInt64
        Return IConvertibleValue.ToInt64(provider)
    End Function

    Private Function System_IConvertible_ToSByte(ByVal provider As IFormatProvider) As SByte Implements System.IConvertible.ToSByte
        Return IConvertibleValue.ToSByte(provider)
    End Function

    Private Function System_IConvertible_ToSingle(ByVal provider As IFormatProvider) As Single Implements System.IConvertible.ToSingle
        Return IConvertibleValue.ToSingle(provider)
    End Function

    Private Function System_IConvertible_ToString(ByVal provider As IFormatProvider) As String Implements System.IConvertible.ToString
        Return IConvertibleValue.ToString(provider)
    End Function

    Private Function System_IConvertible_ToType(ByVal conversionType As System.Type, ByVal provider As IFormatProvider) As Object Implements System.IConvertible.ToType
        Return IConvertibleValue.ToType(conversionType, provider)
    End Function

    Private Function System_IConvertible_ToUInt16(ByVal provider As IFormatProvider) As UShort Implements System.IConvertible.ToUInt16
        Return IConvertibleValue.ToUInt16(provider)
    End Function

    Private Function System_IConvertible_ToUInt32(ByVal provider As IFormatProvider) As UInteger Implements System.IConvertible.ToUInt32
        Return IConvertibleValue.ToUInt32(provider)
    End Function

    Private Function System_IConvertible_ToUInt64(ByVal provider As IFormatProvider) As ULong Implements System.IConvertible.ToUInt64
        Return IConvertibleValue.ToUInt64(provider)
    End Function

#End Region

    ' NOTE para a interface System.Collections.IEnumerable ser visivel entre assemblies tem que implementar o indexador com sintaxe C#
    Default Public Property Item(ByVal arg As Object, _
                                  ByVal arg1 As Object, ByVal arg2 As Object, _
                                  ByVal arg3 As Object, ByVal arg4 As Object, _
                                  ByVal arg5 As Object, ByVal arg6 As Object, _
                                  ByVal arg7 As Object, ByVal arg8 As Object, _
                                  ByVal arg9 As Object, ByVal arg10 As Object) As VB6Variant
        Get
            ' user data type (value type) with indexed properties
            Dim result As Object
            ' arg is always passed. EvalArgumentCount gives the position of the last supplied
            ' argument among arg1 through arg10 and swaps missing markers in these parameters for
            ' Type.Missing, so each Case passes arg plus that many further arguments. The
            ' late-bound result is wrapped by CVar6.
            Dim count As Integer = EvalArgumentCount(arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9, arg10)
            Select Case count
                Case 0 : result = CallByName(Me.Value, Nothing, CallType.Get, arg)
                Case 1 : result = CallByName(Me.Value, Nothing, CallType.Get, arg, arg1)
                Case 2 : result = CallByName(Me.Value, Nothing, CallType.Get, arg, arg1, arg2)
                Case 3 : result = CallByName(Me.Value, Nothing, CallType.Get, arg, arg1, arg2, arg3)
                Case 4 : result = CallByName(Me.Value, Nothing, CallType.Get, arg, arg1, arg2, arg3, arg4)
                Case 5 : result = CallByName(Me.Value, Nothing, CallType.Get, arg, arg1, arg2, arg3, arg4, arg5)
                Case 6 : result = CallByName(Me.Value, Nothing, CallType.Get, arg, arg1, arg2, arg3, arg4, arg5, arg6)
                Case 7 : result = CallByName(Me.Value, Nothing, CallType.Get, arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7)
                Case 8 : result = CallByName(Me.Value, Nothing, CallType.Get, arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8)
                Case 9 : result = CallByName(Me.Value, Nothing, CallType.Get, arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9)
                Case 10 : result = CallByName(Me.Value, Nothing, CallType.Get, arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9, arg10)
                Case Else : Throw New Exception("Too many arguments in late-bound calls")
            End Select

            Return VB6VariantMethods.CVar6(result)
        End Get
        Set(ByVal newValue As VB6Variant)
            ' Boxes the incoming variant. It is stored as a VB6Variant unless the target is an
            ' array with a different element type.
            Dim v As Object = newValue
            If Me.Value.GetType.IsArray Then
                Dim elementType As System.Type = Me.Value.GetType.GetElementType
                If elementType Is GetType(VB6Variant) Then
                    'SKIP
                Else
                    ' For a typed array, the raw value is unwrapped and, when convertible, changed
                    ' to the element type. For example, a Double 2.6 written into an Integer array
                    ' becomes 3 through Convert.ChangeType. Values that are not IConvertible are
                    ' stored unconverted.
                    v = newValue.Value
                    If TypeOf v Is IConvertible Then
                        v = Convert.ChangeType(newValue.Value, elementType)
                    End If
                End If
            End If

            ' Uses the same counting as the getter. In each Case the new value v goes last, after
            ' the indexes, which is where CallType.Let takes the assigned value.
            Dim count As Integer = EvalArgumentCount(arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9, arg10)
            Select Case count
                Case 0 : CallByName(Me.Value, Nothing, CallType.Let, arg, v)
                Case 1 : CallByName(Me.Value, Nothing, CallType.Let, arg, arg1, v)
                Case 2 : CallByName(Me.Value, Nothing, CallType.Let, arg, arg1, arg2, v)
                Case 3 : CallByName(Me.Value, Nothing, CallType.Let, arg, arg1, arg2, arg3, v)
                Case 4 : CallByName(Me.Value, Nothing, CallType.Let, arg, arg1, arg2, arg3, arg4, v)
                Case 5 : CallByName(Me.Value, Nothing, CallType.Let, arg, arg1, arg2, arg3, arg4, arg5, v)
                Case 6 : CallByName(Me.Value, Nothing, CallType.Let, arg, arg1, arg2, arg3, arg4, arg5, arg6, v)
                Case 7 : CallByName(Me.Value, Nothing, CallType.Let, arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, v)
                Case 8 : CallByName(Me.Value, Nothing, CallType.Let, arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, v)
                Case 9 : CallByName(Me.Value, Nothing, CallType.Let, arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9, v)
                Case 10 : CallByName(Me.Value, Nothing, CallType.Let, arg, arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9, arg10, v)
                Case Else : Throw New Exception("Too many arguments in late-bound calls")
            End Select
        End Set
    End Property

    ' Evaluate the number of arguments (non-Missing Value arguments).
    Private Function EvalArgumentCount(ByRef arg1 As Object, ByRef arg2 As Object, ByRef arg3 As Object, _
        ByRef arg4 As Object, ByRef arg5 As Object, ByRef arg6 As Object, _
        ByRef arg7 As Object, ByRef arg8 As Object, ByRef arg9 As Object, _
        ByRef arg10 As Object) As Integer
        ' Missing values are actually the value "(Missing Value)"
        ' immediately followed by two null characters. Convert
        ' missing values to the type Missing.
        ' Count the real number of arguments.
        ' NOTE
        ' we should use NotVariantStruct (NoArg) here as missing value provided by Compiler is only optimized for primitive types.
        ' More over compiler optimized values (primitive types) will have no qualified TypeCode.CompilerIlEmpty only when callsite 
        ' is CallByName that we have solved by passing 'Me.Value' do not attempted to analyze its explicitness.
        Dim nArguments As Integer = 0
        ' Each supplied argument overwrites nArguments with its position, so the result is the
        ' index of the last non-missing argument, not a count of supplied ones. If arg1 is given,
        ' arg2 missing, arg3 given and the rest missing, the result is 3, and arg2 reaches
        ' CallByName as Type.Missing. A Nothing argument never equals the marker, so it counts as
        ' supplied.
        If "(Missing Value)" & vbNullChar & vbNullChar = CType(arg1, String) Then arg1 = System.Type.Missing Else nArguments = 1
        If "(Missing Value)" & vbNullChar & vbNullChar = CType(arg2, String) Then arg2 = System.Type.Missing Else nArguments = 2
        If "(Missing Value)" & vbNullChar & vbNullChar = CType(arg3, String) Then arg3 = System.Type.Missing Else nArguments = 3
        If "(Missing Value)" & vbNullChar & vbNullChar = CType(arg4, String) Then arg4 = System.Type.Missing Else nArguments = 4
        If "(Missing Value)" & vbNullChar & vbNullChar = CType(arg5, String) Then arg5 = System.Type.Missing Else nArguments = 5
        If "(Missing Value)" & vbNullChar & vbNullChar = CType(arg6, String) Then arg6 = System.Type.Missing Else nArguments = 6
        If "(Missing Value)" & vbNullChar & vbNullChar = CType(arg7, String) Then arg7 = System.Type.Missing Else nArguments = 7
        If "(Missing Value)" & vbNullChar & vbNullChar = CType(arg8, String) Then arg8 = System.Type.Missing Else nArguments = 8
        If "(Missing Value)" & vbNullChar & vbNullChar = CType(arg9, String) Then arg9 = System.Type.Missing Else nArguments = 9
        ' A supplied tenth argument returns 10 at once, since no later argument can change the
        ' count.
        If "(Missing Value)" & vbNullChar & vbNullChar = CType(arg10, String) Then arg10 = System.Type.Missing Else Return 10
        Return nArguments
    End Function
End Structure
