' Supplies the integer-division, exponent, comparison and bitwise And operators of the VB6Variant
' structure, overloaded for a variant paired with each primitive type, Char, DateTime, String,
' Object or another variant. Most overloads only convert the plain operand and hand off to a core
' overload for their operator: the variant-variant forms for \, ^ and And, the Double forms for ^
' and And, and CompareTo for the comparisons. The <> forms negate =, <= negates >, and >= negates
' <, so changing a core overload changes every operator built on it. Null operands are usually
' returned as the result instead of raising an error, and the Char forms return String rather than
' a variant.
Option Strict On

Partial Public Structure VB6Variant
    Implements IEnumerable, IConvertible

#Region "  Operator Overloads  "

#Region "     \ (IntDiv)    "

    ''' <summary>
    ''' Integer division of two variants: a Null on either side is returned as the result before any
    ''' conversion, with the left operand checked first, so Null \ 0 yields Null instead of an
    ''' error, and 5 \ Null yields Null too.
    ''' </summary>
    Public Shared Operator \(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        If var.IsNull Then 'user can specify Null
            Return var
        ElseIf var2.IsNull Then 'user can specify Null
            Return var2
        End If

        ' The divisor is parsed to a Double by StrToDbl and then rounded by CInt, which uses
        ' banker's rounding: 2.5 becomes 2 and 3.5 becomes 4, so any divisor of 0.5 or less in
        ' magnitude rounds to 0 and triggers the error below; a value outside the Integer range
        ' makes CInt throw an OverflowException.
        Dim divisor As Integer = CInt(StrToDbl(var2))
        If divisor = 0 Then
            ' Err.Raise(11) is the VB runtime's division-by-zero error; raising it throws, so the
            ' division below only runs with a non-zero divisor.
            Err.Raise(11) 'this should fail, like it doen with VB6
        End If

        ' Only the divisor has been rounded at this point; the rounded Integer is passed on to
        ' another \ overload, which performs the actual division of the untouched dividend.
        Return var \ divisor
    End Operator

    ''' <summary>
    ''' Variant on the left, arbitrary object on the right: if TryCastToVB6Variant can turn the
    ''' object into a variant, the variant-variant form handles it, including its Null and
    ''' zero-divisor checks; otherwise the object is parsed with StrToDbl and divided as a number.
    ''' </summary>
    Public Shared Operator \(ByVal var As VB6Variant, ByVal num As Object) As VB6Variant

        ' iVar is filled by TryCastToVB6Variant and is only read when that call reports success.
        Dim iVar As New VB6Variant
        If TryCastToVB6Variant(num, iVar) Then
            Return var \ iVar
        Else
            Return var \ StrToDbl(num)
        End If
    End Operator

    ''' <summary>
    ''' Mirror of the form above with the object as dividend; operand order is kept, so obj \ var
    ''' still divides the object by the variant.
    ''' </summary>
    Public Shared Operator \(ByVal num As Object, ByVal var As VB6Variant) As VB6Variant
        Dim iVar As New VB6Variant
        If TryCastToVB6Variant(num, iVar) Then
            Return iVar \ var
        Else
            Return StrToDbl(num) \ var
        End If
    End Operator

#End Region

#Region "     ^ (Exponent)    "

    ''' <summary>
    ''' Boolean exponents go through CDbl, which maps True to -1 and False to 0, so 4 ^ True is 4 ^
    ''' -1 = 0.25 and a non-Null numeric variant ^ False is 1.
    ''' </summary>
    Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        Return var ^ CDbl(num)
    End Operator
    ''' <summary>
    ''' With the Boolean as base, True ^ 2 becomes (-1) ^ 2 = 1 and True ^ 3 becomes -1.
    ''' </summary>
    Public Shared Operator ^(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator
    ''' <summary>
    ''' Byte, Short, Int32, Int64 and Single operands are widened with CDbl and routed to the Double
    ''' overloads, which hold the Null check and the Math.Pow call.
    ''' </summary>
    Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Return var ^ CDbl(num)
    End Operator
    Public Shared Operator ^(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator
    Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Short) As VB6Variant
        Return var ^ CDbl(num)
    End Operator
    Public Shared Operator ^(ByVal num As Short, ByVal var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator
    Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
        Return var ^ CDbl(num)
    End Operator
    Public Shared Operator ^(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator
    ''' <summary>
    ''' CDbl of an Int64 beyond 2^53 loses precision, e.g. 9007199254740993 becomes 9007199254740992
    ''' before the power is taken.
    ''' </summary>
    Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
        Return var ^ CDbl(num)
    End Operator
    Public Shared Operator ^(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator
    Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Return var ^ CDbl(num)
    End Operator
    Public Shared Operator ^(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return CDbl(num) ^ var
    End Operator
    ''' <summary>
    ''' Core form for a variant base: a Null base is returned unchanged, otherwise the base is
    ''' parsed by StrToDbl and raised with Math.Pow, which follows IEEE rules instead of raising
    ''' errors, e.g. 0 ^ -1 gives positive infinity and (-8) ^ (1/3) gives NaN.
    ''' </summary>
    Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        'VB6 returns the following values, without error, so I cannot be convinced
        'to ignore the Nulls, it was for this reason that I decided "Do NOT ignore
        'Nulls
        '    Debug.Print Null ^ True  ' = Null
        '    Debug.Print Null ^ 10 ' = Null
        '    Debug.Print True ^ Null ' = Null

        If var.IsNull Then
            ' Returning var itself keeps the Null; the Double exponent is never looked at, so Null
            ' ^ 0 is Null as well.
            Return var
        End If

        ' The Double from Math.Pow is converted to VB6Variant on return, so even whole inputs such
        ' as "2" ^ 3 produce 8 computed as a Double.
        Return Math.Pow(StrToDbl(var), num)
    End Operator
    ''' <summary>
    ''' Core form for a numeric base and a variant exponent; only the variant can be Null, and a
    ''' Null exponent gives Null even for 1 ^ Null.
    ''' </summary>
    Public Shared Operator ^(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        If var.IsNull Then
            Return var
        End If

        Return Math.Pow(num, StrToDbl(var))
    End Operator
    Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return var ^ Convert.ToDouble(num)
    End Operator
    Public Shared Operator ^(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return Convert.ToDouble(num) ^ var
    End Operator
    ''' <summary>
    ''' String operands are parsed by StrToDbl and then use the Double overloads, so "3" ^ var
    ''' behaves as 3 ^ var.
    ''' </summary>
    Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return var ^ StrToDbl(num)
    End Operator
    Public Shared Operator ^(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return StrToDbl(num) ^ var
    End Operator
    ''' <summary>
    ''' Char operands become one-character strings and reuse the String overloads, and the variant
    ''' result is turned into text with CStr, so these two forms return String.
    ''' </summary>
    Public Shared Operator ^(ByVal var As VB6Variant, ByVal str As Char) As String
        Return CStr(var ^ CStr(str))
    End Operator
    Public Shared Operator ^(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(CStr(str) ^ var)
    End Operator
    ''' <summary>
    ''' Core variant-variant power. The exponent is checked for Null first, so any base, Empty
    ''' included, raised to Null gives Null before the base's type is examined.
    ''' </summary>
    Public Shared Operator ^(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        If var2.VarType = VariantType.Null Then
            Return var2
        End If

        Select Case var.VarType
            'something is going on in VB under the hood here
            'when var = Empty I only get the error when var2 = 0
            '    Debug.Print Empty ^ Empty   'error
            '    Debug.Print Null ^ Null     'Null
            '    Debug.Print Now() ^ Null    'Null
            '    Debug.Print Empty ^ Null    'Null
            '    
            'Also, look that the lack of an error in the 5th test (below)
            '    Debug.Print Empty ^ 10 'ok
            '    Debug.Print Empty ^ Now() 'ok

            Case VariantType.Empty
                ' An Empty base raised to an Empty exponent raises error 6, the VB runtime's
                ' overflow error; for any other non-Null exponent an Empty base yields 0 without
                ' looking at the exponent's value.
                If var2.VarType = VariantType.Empty Then
                    Err.Raise(6) 'overflow
                End If
                ' The Integer 0 is converted to a variant on return, so Empty ^ 10 gives numeric
                ' 0.
                Return New VB6Variant(0)
            Case VariantType.Null
                Return var
            ' A String base is parsed with StrToDbl, but the exponent is converted with CDbl on
            ' its raw Value, so a text exponent such as "2" converts through VB's string
            ' conversion while a non-numeric one makes CDbl throw an InvalidCastException.
            Case VariantType.String
                Return New VB6Variant(CType(Math.Pow(StrToDbl(var.Value), CDbl(var2.Value)), Double))
            ' Every other base type is converted with CDbl on its raw Value; for a Boolean base
            ' this gives True as -1, so True ^ 2 is 1.
            Case Else
                Return New VB6Variant(CType(Math.Pow(CDbl(var.Value), CDbl(var2.Value)), Double))
        End Select

    End Operator

    ''' <summary>
    ''' Variant base with an arbitrary object exponent: objects TryCastToVB6Variant accepts take the
    ''' variant-variant path with its Empty and Null rules; anything else is parsed with StrToDbl
    ''' and uses the Double exponent path, where only a Null base is special.
    ''' </summary>
    Public Shared Operator ^(ByVal var As VB6Variant, ByVal num As Object) As VB6Variant
        Dim iVar As New VB6Variant
        If TryCastToVB6Variant(num, iVar) Then
            Return var ^ iVar
        Else
            Return var ^ StrToDbl(num)
        End If

    End Operator
    ''' <summary>
    ''' Mirror with the object as base; a convertible object reaches the variant-variant form, so
    ''' the base's variant type decides which case applies there.
    ''' </summary>
    Public Shared Operator ^(ByVal num As Object, ByVal var As VB6Variant) As VB6Variant
        Dim iVar As New VB6Variant
        If TryCastToVB6Variant(num, iVar) Then
            Return iVar ^ var
        Else
            Return StrToDbl(num) ^ var
        End If

    End Operator
#End Region

#Region "     = (Eq)    "
    '--------------------------------------------------------------------------------------------
    '               Comparison Operator Overloads
    '--------------------------------------------------------------------------------------------
    Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        ' Equality with a Boolean is reduced to var.CompareTo(num) yielding zero; how the two
        ' types rank against each other is left entirely to CompareTo.
        Return var.CompareTo(num) = 0
    End Operator
    Public Shared Operator =(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        ' The reversed forms of = swap their operands and reuse the variant-first overload, since
        ' equality does not depend on order.
        Return var = num
    End Operator

    Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator
    Public Shared Operator =(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator
    Public Shared Operator =(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    ''' <summary>
    ''' Only the Int32 form checks the comparison result for Null before reading it: a Null result
    ''' is passed back unchanged, and otherwise the result's Value is cast with CInt and tested
    ''' against 0.
    ''' </summary>
    Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
        Dim res As VB6Variant = var.CompareTo(num)
        If res.IsNull Then
            Return res
        End If
        Return CInt(res.Value) = 0
    End Operator
    Public Shared Operator =(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator
    Public Shared Operator =(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator
    Public Shared Operator =(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator
    Public Shared Operator =(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator
    Public Shared Operator =(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    Public Shared Operator =(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator
    Public Shared Operator =(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
        Return var = num
    End Operator
    Public Shared Operator =(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return var.CompareTo(num) = 0
    End Operator
    Public Shared Operator =(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return var = num
    End Operator

    ''' <summary>
    ''' Char forms compare against the one-character string and convert the variant result with
    ''' CStr, so they return String rather than a variant.
    ''' </summary>
    Public Shared Operator =(ByVal var As VB6Variant, ByVal str As Char) As String
        Return CStr(var = CStr(str))
    End Operator
    Public Shared Operator =(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(CStr(str) = var)
    End Operator

    ''' <summary>
    ''' Variant-to-variant equality also rests wholly on CompareTo; two Empty or two Null variants
    ''' are equal only if CompareTo reports 0 for them.
    ''' </summary>
    Public Shared Operator =(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        Return var.CompareTo(var2) = 0
    End Operator

    ''' <summary>
    ''' Object forms pass the object straight to CompareTo without TryCastToVB6Variant, unlike the
    ''' object forms of \, ^ and And.
    ''' </summary>
    Public Shared Operator =(ByVal var As VB6Variant, ByVal obj As Object) As VB6Variant
        Return var.CompareTo(obj) = 0
    End Operator
    Public Shared Operator =(ByVal obj As Object, ByVal var As VB6Variant) As VB6Variant
        Return var = obj
    End Operator

#End Region

#Region "     <> (NotEq)    "

    ''' <summary>
    ''' Each &lt;&gt; overload negates the matching = overload with the variant's Not operator, so
    ''' any change to equality or to Not changes inequality too; the reversed forms call the
    ''' variant-first = directly.
    ''' </summary>
    Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        Return Not (var = num)
    End Operator
    Public Shared Operator <>(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Return Not (var = num)
    End Operator
    Public Shared Operator <>(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
        Return Not (var = num)
    End Operator
    Public Shared Operator <>(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
        Return Not (var = num)
    End Operator
    Public Shared Operator <>(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
        Return Not (var = num)
    End Operator
    Public Shared Operator <>(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Return Not (var = num)
    End Operator
    Public Shared Operator <>(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        Return Not (var = num)
    End Operator
    Public Shared Operator <>(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return Not (var = num)
    End Operator
    Public Shared Operator <>(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
        Return Not (var = num)
    End Operator
    Public Shared Operator <>(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    Public Shared Operator <>(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return Not (var = num)
    End Operator
    Public Shared Operator <>(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return Not (var = num)
    End Operator

    ''' <summary>
    ''' As with =, the Char forms return the text of the negated comparison.
    ''' </summary>
    Public Shared Operator <>(ByVal var As VB6Variant, ByVal str As Char) As String
        Return CStr(Not (var = CStr(str)))
    End Operator
    Public Shared Operator <>(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(Not (CStr(str) = var))
    End Operator

    Public Shared Operator <>(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        Return Not (var = var2)
    End Operator

    Public Shared Operator <>(ByVal var As VB6Variant, ByVal obj As Object) As VB6Variant
        Return Not (var = obj)
    End Operator
    Public Shared Operator <>(ByVal obj As Object, ByVal var As VB6Variant) As VB6Variant
        Return Not (var = obj)
    End Operator

#End Region

#Region "     < (LessThan)    "

    '--------------------------------------------------------------------------------------------
    '               Comparison Operator Overloads
    '--------------------------------------------------------------------------------------------
    Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        ' Less-than is read off CompareTo: a negative result means var ranks before num. The
        ' reversed forms keep var as the receiver and flip the test, so num < var becomes
        ' var.CompareTo(num) > 0.
        Return var.CompareTo(num) < 0
    End Operator
    Public Shared Operator <(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        ' With var holding 5, var.CompareTo(3) must come out positive for 3 < var to give True.
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator
    Public Shared Operator <(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator
    Public Shared Operator <(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    ''' <summary>
    ''' The Int32 form matches only a CompareTo result of exactly -1, so it depends on CompareTo
    ''' reporting "less" as -1 rather than any negative number; the other forms accept any value
    ''' below 0.
    ''' </summary>
    Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
        Return var.CompareTo(num) = -1
    End Operator
    Public Shared Operator <(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator
    Public Shared Operator <(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator
    Public Shared Operator <(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator
    Public Shared Operator <(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator
    Public Shared Operator <(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator
    Public Shared Operator <(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator

    Public Shared Operator <(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator
    Public Shared Operator <(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator


    ''' <summary>
    ''' String forms hand the text to CompareTo unchanged, so whether "10" &lt; var is ordered as
    ''' text or as a number is decided there.
    ''' </summary>
    Public Shared Operator <(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator
    Public Shared Operator <(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator
    ''' <summary>
    ''' Char forms use the one-character String overload and return its result as text via CStr.
    ''' </summary>
    Public Shared Operator <(ByVal var As VB6Variant, ByVal str As Char) As String
        Return CStr(var < CStr(str))
    End Operator
    Public Shared Operator <(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(CStr(str) < var)
    End Operator
    Public Shared Operator <(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        Return var.CompareTo(var2) < 0
    End Operator
    ''' <summary>
    ''' Object forms give the object directly to CompareTo, with the same sign flip in the reversed
    ''' form as the other reversed overloads.
    ''' </summary>
    Public Shared Operator <(ByVal var As VB6Variant, ByVal obj As Object) As VB6Variant
        Return var.CompareTo(obj) < 0
    End Operator
    Public Shared Operator <(ByVal obj As Object, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(obj) > 0
    End Operator

#End Region

#Region "     > (GreaterThan)    "

    ''' <summary>
    ''' Greater-than mirrors less-than: a positive CompareTo result means var ranks after num, and
    ''' the reversed forms test for a negative result instead.
    ''' </summary>
    Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator
    Public Shared Operator >(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator
    Public Shared Operator >(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator
    Public Shared Operator >(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
        ' Like the Int32 less-than, this form needs CompareTo to return exactly 1 for "greater";
        ' any other positive value does not match.
        Return var.CompareTo(num) = 1
    End Operator
    Public Shared Operator >(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator
    Public Shared Operator >(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator
    Public Shared Operator >(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator
    Public Shared Operator >(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator
    Public Shared Operator >(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator


    ''' <summary>
    ''' Date forms use CompareTo like the rest; no date-to-number conversion happens here, unlike
    ''' the And date forms.
    ''' </summary>
    Public Shared Operator >(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator
    Public Shared Operator >(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return var.CompareTo(num) > 0
    End Operator
    Public Shared Operator >(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(num) < 0
    End Operator

    Public Shared Operator >(ByVal var As VB6Variant, ByVal str As Char) As String
        Return CStr(var > CStr(str))
    End Operator
    Public Shared Operator >(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(CStr(str) > var)
    End Operator
    Public Shared Operator >(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        Return var.CompareTo(var2) > 0
    End Operator

    Public Shared Operator >(ByVal var As VB6Variant, ByVal obj As Object) As VB6Variant
        Return var.CompareTo(obj) > 0
    End Operator
    Public Shared Operator >(ByVal obj As Object, ByVal var As VB6Variant) As VB6Variant
        Return var.CompareTo(obj) < 0
    End Operator

#End Region

#Region "     <= (LessThanOrEq)    "

    ''' <summary>
    ''' Less-or-equal is built as Not of greater-than, so each form's result is whatever &gt;
    ''' yields, passed through the variant's Not operator.
    ''' </summary>
    Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        Return Not (var > num)
    End Operator
    ''' <summary>
    ''' The reversed form negates the reversed &gt;: num &lt;= var becomes Not (var.CompareTo(num)
    ''' &lt; 0); with num 3 and var 5, CompareTo is positive, so 3 &gt; 5 is False and the result is
    ''' True.
    ''' </summary>
    Public Shared Operator <=(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Return Not (var > num)
    End Operator
    Public Shared Operator <=(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
        Return Not (var > num)
    End Operator
    Public Shared Operator <=(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    ''' <summary>
    ''' Through Not (var &gt; num), this form inherits the Int32 &gt; overload's match on a
    ''' CompareTo result of exactly 1.
    ''' </summary>
    Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
        Return Not (var > num)
    End Operator
    Public Shared Operator <=(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
        Return Not (var > num)
    End Operator
    Public Shared Operator <=(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Return Not (var > num)
    End Operator
    Public Shared Operator <=(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        Return Not (var > num)
    End Operator
    Public Shared Operator <=(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return Not (var > num)
    End Operator
    Public Shared Operator <=(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator

    Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
        Return Not (var > num)
    End Operator
    Public Shared Operator <=(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator


    Public Shared Operator <=(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return Not (var > num)
    End Operator
    Public Shared Operator <=(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return Not (num > var)
    End Operator
    Public Shared Operator <=(ByVal var As VB6Variant, ByVal str As Char) As String
        Return CStr(var <= CStr(str))
    End Operator
    Public Shared Operator <=(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(CStr(str) <= var)
    End Operator
    ''' <summary>
    ''' Variant-variant &lt;= is Not applied to the variant-variant &gt;, so two variants that
    ''' CompareTo ranks equal give Not False.
    ''' </summary>
    Public Shared Operator <=(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        Return Not (var > var2)
    End Operator

    Public Shared Operator <=(ByVal var As VB6Variant, ByVal obj As Object) As VB6Variant
        Return Not (var > obj)
    End Operator
    Public Shared Operator <=(ByVal obj As Object, ByVal var As VB6Variant) As VB6Variant
        Return Not (obj > var)
    End Operator

#End Region

#Region "     >= (GtThanOrEq)    "

    ''' <summary>
    ''' Greater-or-equal is built as Not of less-than, mirroring &lt;=; the reversed form num &gt;=
    ''' var becomes Not (num &lt; var), which in turn is Not (var.CompareTo(num) &gt; 0).
    ''' </summary>
    Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        Return Not (var < num)
    End Operator
    Public Shared Operator >=(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Return Not (var < num)
    End Operator
    Public Shared Operator >=(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
        Return Not (var < num)
    End Operator
    Public Shared Operator >=(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    ''' <summary>
    ''' The Int32 form here inherits the exact -1 match of the Int32 &lt; overload.
    ''' </summary>
    Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
        Return Not (var < num)
    End Operator
    Public Shared Operator >=(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
        Return Not (var < num)
    End Operator
    Public Shared Operator >=(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Return Not (var < num)
    End Operator
    Public Shared Operator >=(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        Return Not (var < num)
    End Operator
    Public Shared Operator >=(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return Not (var < num)
    End Operator
    Public Shared Operator >=(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator

    Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
        Return Not (var < num)
    End Operator
    Public Shared Operator >=(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator


    Public Shared Operator >=(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return Not (var < num)
    End Operator
    Public Shared Operator >=(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return Not (num < var)
    End Operator
    Public Shared Operator >=(ByVal var As VB6Variant, ByVal str As Char) As String
        Return CStr(var >= CStr(str))
    End Operator
    Public Shared Operator >=(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(CStr(str) >= var)
    End Operator
    Public Shared Operator >=(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        Return Not (var < var2)
    End Operator

    ''' <summary>
    ''' Object forms negate the object comparisons, which pass the object straight to CompareTo.
    ''' </summary>
    Public Shared Operator >=(ByVal var As VB6Variant, ByVal obj As Object) As VB6Variant
        Return Not (var < obj)
    End Operator
    Public Shared Operator >=(ByVal obj As Object, ByVal var As VB6Variant) As VB6Variant
        Return Not (obj < var)
    End Operator

#End Region

#Region "     And (BinaryAnd)    "

    '--------------------------------------------------------------------------------------------
    '               Logical Operator Overloads. Note that some of these may be coded
    '               differently than VB 6.
    '--------------------------------------------------------------------------------------------

    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        ' Boolean And: False is tested first, so False And Null gives 0 rather than Null, while
        ' True And Null gives Null. True is VB's all-bits -1, so True And var returns var
        ' unchanged. In both the False and True branches CheckTrueFalseString runs on var before
        ' returning, even though the result does not depend on var's value.
        If Not num Then
            CheckTrueFalseString(var)
            ' The result is built from the Integer 0, not from the Boolean False.
            Return 0
        ElseIf var.IsNull Then
            Return var
        ElseIf num Then
            CheckTrueFalseString(var)
            Return var
        Else
            Return var And CShort(num)
        End If
    End Operator
    ''' <summary>
    ''' Bitwise And is order-independent, so most reversed overloads just call the variant-first
    ''' form with the operands swapped.
    ''' </summary>
    Public Shared Operator And(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        Return var And num
    End Operator

    ''' <summary>
    ''' Whole-number and Single operands are widened to Double so the Double overload's zero and -1
    ''' shortcuts apply to them too, e.g. var And 0 gives 0 even for a Null var.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Return var And CDbl(num)
    End Operator
    Public Shared Operator And(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return var And num
    End Operator

    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As Int16) As VB6Variant
        Return var And CDbl(num)
    End Operator
    Public Shared Operator And(ByVal num As Int16, ByVal var As VB6Variant) As VB6Variant
        Return var And num
    End Operator

    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As Int32) As VB6Variant
        Return var And CDbl(num)
    End Operator
    Public Shared Operator And(ByVal num As Int32, ByVal var As VB6Variant) As VB6Variant
        Return var And num
    End Operator

    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As Int64) As VB6Variant
        Return var And CDbl(num)
    End Operator
    Public Shared Operator And(ByVal num As Int64, ByVal var As VB6Variant) As VB6Variant
        Return var And num
    End Operator

    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Return var And CDbl(num)
    End Operator
    Public Shared Operator And(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return var And num
    End Operator

    ''' <summary>
    ''' Core numeric And. The zero test comes before the Null test, so Null And 0 is 0 while Null
    ''' And 5 is Null; -1 has every bit set, so var And -1 returns var itself.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        If num = 0 Then
            CheckTrueFalseString(var)
            'when a VB boolean False is and'd with a Null, it results in
            'a 0
            Return 0 'VB6 behaves in this manner
        ElseIf var.IsNull Then
            Return var
        ElseIf num = -1 Then
            CheckTrueFalseString(var)
            Return var
        Else
            ' Both sides are rounded with CInt (banker's rounding) and combined bit by bit as
            ' 32-bit Integers: "12" And 10 gives 1100 And 1010 = 1000, i.e. 8, and 2.5 And 3
            ' becomes 2 And 3 = 2. Values outside the Integer range make CInt throw an
            ' OverflowException.
            Return CInt(StrToDbl(var)) And CInt(num)
        End If
    End Operator
    Public Shared Operator And(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return var And num
    End Operator

    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return var And Convert.ToDouble(num)
    End Operator
    Public Shared Operator And(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return var And Convert.ToDouble(num)
    End Operator

    ''' <summary>
    ''' Date operands get none of the 0 or -1 shortcuts: a Null variant gives Null, otherwise the
    ''' variant is parsed with StrToDbl, the date is turned into a number by VB6Methods.CDbl6, and
    ''' both are rounded with CInt and combined bitwise.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As DateTime) As VB6Variant
        If var.IsNull Then
            Return var
        Else
            'it is assumed that a reference to the low level type was
            'made, so lets assume that is right
            Return CInt(StrToDbl(var)) And CInt(VB6Methods.CDbl6(num))
        End If

    End Operator
    Public Shared Operator And(ByVal num As DateTime, ByVal var As VB6Variant) As VB6Variant
        Return var And num
    End Operator


    ''' <summary>
    ''' Text operands are parsed with StrToDbl first, so "0" and "-1" reach the Double overload's
    ''' shortcuts.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        Return var And StrToDbl(num)
    End Operator
    Public Shared Operator And(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return var And num
    End Operator
    ''' <summary>
    ''' Char forms And with the one-character string and return the result as text.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal str As Char) As String
        Return CStr(var And CStr(str))
    End Operator
    Public Shared Operator And(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(CStr(str) And var)
    End Operator
    ''' <summary>
    ''' Variant-variant And tests in a fixed order: a False Boolean on either side gives 0 after
    ''' CheckTrueFalseString on the other side; then a numeric zero on either side gives 0; then two
    ''' non-Null operands are combined bitwise; Null is the result only when none of these apply.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        If var.VarType = VariantType.Boolean AndAlso CBool(var.Value) = CBool(False) Then
            'note that while in VB6 Null and "" would work with an And operator
            '    having the variant be False, you dont want that here
            CheckTrueFalseString(var2)

            'return new zero value (not really necessary)
            Return 0
        ElseIf var2.VarType = VariantType.Boolean AndAlso CBool(var2.Value) = CBool(False) Then
            CheckTrueFalseString(var)

            'return a new zero value (not really necessary)
            Return 0
        ElseIf var.IsNumeric AndAlso CDbl(var.Value) = 0.0R Then
            ' A numeric zero wins over anything on the other side, so 0 And Null is 0; unlike the
            ' False tests above, the other operand is not passed to CheckTrueFalseString.
            Return 0
        ElseIf var2.IsNumeric AndAlso CDbl(var2.Value) = 0.0R Then
            Return 0
        ElseIf Not var.IsNull AndAlso Not var2.IsNull Then
            ' Both sides are parsed with StrToDbl, rounded by CInt and combined as 32-bit
            ' Integers, e.g. 6 And 3 gives 110 And 011 = 010, i.e. 2.
            Return CInt(StrToDbl(var)) And CInt(StrToDbl(var2))
        Else
            ' Reached only when at least one side is Null and neither side is a False Boolean or a
            ' numeric zero, e.g. Null And 5 or Null And Null.
            Return Null
        End If
    End Operator

    ''' <summary>
    ''' Objects that TryCastToVB6Variant accepts take the variant-variant path; anything else is
    ''' parsed with StrToDbl and handled by the Double overload with its 0 and -1 shortcuts.
    ''' </summary>
    Public Shared Operator And(ByVal var As VB6Variant, ByVal obj As Object) As VB6Variant
        Dim iVar As New VB6Variant
        If TryCastToVB6Variant(obj, iVar) Then
            Return var And iVar
        Else
            Return var And StrToDbl(obj)
        End If

    End Operator
    ''' <summary>
    ''' Reversed object form, swapping the operands into the variant-first overload.
    ''' </summary>
    Public Shared Operator And(ByVal obj As Object, ByVal var As VB6Variant) As VB6Variant
        Return var And obj
    End Operator

#End Region


#End Region


End Structure
