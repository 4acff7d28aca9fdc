' Gives VB6Variant its Or, Xor and Mod operators against the primitive types, Decimal, DateTime,
' String, Char, Object and another VB6Variant. It also supplies the implicit conversions in both
' directions and the constructors those conversions call. Most typed overloads reduce the other
' operand to Double and hand off to the Double overload. That overload rounds both sides to
' Integer with CInt and applies the .NET bitwise or remainder operator. Null stays Null, except
' where Or meets True or -1, and a 0 or False operand returns the variant unchanged for Or and
' Xor. The conversions into VB6Variant end in constructors that set the Type tag alongside Value,
' and the Byte and Short branches of Mod read that tag.
Imports VB = Microsoft.VisualBasic

Partial Public Structure VB6Variant
    Implements IEnumerable, IConvertible

#Region "Variables"
#Region "Exposed fields"
#End Region
#End Region

#Region "Boolean"
    ''' <summary>
    ''' True returns Boolean True whatever var holds, Null included, but var is still passed to
    ''' CheckTrueFalseString first. With False, a Null var stays Null and any other var comes back
    ''' unchanged, keeping its own type, so Short 5 Or False is still Short 5.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal num As Boolean) As VBLibrary.VB6Variant
        If num Then
            CheckTrueFalseString(var)
            Return True
        End If
        If var.IsNull Then Return var
        If Not num Then
            CheckTrueFalseString(var)
            Return var
        End If
        Return CShort(num) Or var
    End Operator

    ''' <summary>
    ''' Or is commutative, so each mirrored overload with the variant on the right just swaps the
    ''' operands.
    ''' </summary>
    Public Shared Operator Or(ByVal num As Boolean, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Or num
    End Operator

    ''' <summary>
    ''' Byte, Short, Integer, Long and Single operands are widened to Double so that the Null, 0 and
    ''' -1 rules live in one overload. A Long outside Integer range later makes CInt throw
    ''' OverflowException.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal num As Byte) As VBLibrary.VB6Variant
        Return var Or CDbl(num)
    End Operator

    Public Shared Operator Or(ByVal num As Byte, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Or num
    End Operator

    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal num As Short) As VBLibrary.VB6Variant
        Return var Or CDbl(num)
    End Operator

    Public Shared Operator Or(ByVal num As Short, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Or num
    End Operator

    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal num As Integer) As VBLibrary.VB6Variant
        Return var Or CDbl(num)
    End Operator

    Public Shared Operator Or(ByVal num As Integer, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Or num
    End Operator

    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal num As Long) As VBLibrary.VB6Variant
        Return var Or CDbl(num)
    End Operator

    Public Shared Operator Or(ByVal num As Long, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Or num
    End Operator

    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal num As Single) As VBLibrary.VB6Variant
        Return var Or CDbl(num)
    End Operator

    Public Shared Operator Or(ByVal num As Single, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Or num
    End Operator

    ''' <summary>
    ''' Since -1 has every bit set, the result is -1 whatever var is, even Null, and it comes back
    ''' as an Integer variant rather than the Boolean True of the Boolean overload. With 0, var is
    ''' returned untouched with its original type.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal num As Double) As VBLibrary.VB6Variant
        If num = -1 Then
            CheckTrueFalseString(var)
            Return -1
        End If
        If var.IsNull Then Return var
        If num = 0 Then
            CheckTrueFalseString(var)
            Return var
        End If
        ' CInt rounds halves to even, so when var converts to 12 and num is 2.5 the result is 12
        ' Or 2 = 1100 Or 0010 = 14. Values beyond Integer range throw OverflowException, and the
        ' Integer result comes back through the widening CType(Integer).
        Return CInt(StrToDbl(var)) Or CInt(num)
    End Operator

    Public Shared Operator Or(ByVal num As Double, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Or num
    End Operator

    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal num As Decimal) As VBLibrary.VB6Variant
        Return var Or System.Convert.ToDouble(num)
    End Operator

    Public Shared Operator Or(ByVal num As Decimal, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Or System.Convert.ToDouble(num)
    End Operator

    ''' <summary>
    ''' There is no 0 or -1 shortcut for dates. A non-null var is always combined with the CDbl6
    ''' value of the date after CInt has rounded it.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal num As System.DateTime) As VBLibrary.VB6Variant
        If var.IsNull Then Return var
        Return CInt(StrToDbl(var)) Or CInt(CDbl6(num))
    End Operator

    Public Shared Operator Or(ByVal num As System.DateTime, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Or num
    End Operator

    ''' <summary>
    ''' The text is reduced by StrToDbl and then obeys the Double rules, so a value of 0 returns var
    ''' unchanged and -1 returns -1.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal num As String) As VBLibrary.VB6Variant
        Return var Or StrToDbl(num)
    End Operator

    Public Shared Operator Or(ByVal num As String, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Or num
    End Operator

    ''' <summary>
    ''' The Char becomes a one-character String and follows the String overload, then CStr turns the
    ''' variant result back into text. So this overload returns String, not VB6Variant.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal str As Char) As String
        Return CStr(var Or CStr(str))
    End Operator

    Public Shared Operator Or(ByVal str As Char, ByVal var As VBLibrary.VB6Variant) As String
        Return CStr(CStr(str) Or var)
    End Operator

    ''' <summary>
    ''' The checks run in a fixed order. A Boolean True on either side returns True after the other
    ''' side goes through CheckTrueFalseString, and then a numeric -1 on either side returns Integer
    ''' -1. Null is looked at only after both, so Null Or True is True and Null Or -1 is -1, while
    ''' Null Or 3 is Null.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal var2 As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        If var.VarType = Microsoft.VisualBasic.VariantType.Boolean AndAlso CBool(var.Value) Then
            CheckTrueFalseString(var2)
            Return True
        End If
        If var2.VarType = Microsoft.VisualBasic.VariantType.Boolean AndAlso CBool(var2.Value) Then
            CheckTrueFalseString(var)
            Return True
        End If
        If var.IsNumeric AndAlso (CDbl(var.Value) = -1) Then Return -1
        If var2.IsNumeric AndAlso (CDbl(var2.Value) = -1) Then Return -1
        ' With both sides non-null, each is reduced by StrToDbl and rounded by CInt. Sides
        ' converting to 6 and 9 give 0110 Or 1001 = 15 as an Integer.
        If var.IsNull = False AndAlso var2.IsNull = False Then
            Return CInt(StrToDbl(var)) Or CInt(StrToDbl(var2))
        End If
        ' Reached only when at least one side is Null and neither side was True or -1.
        Return VB6Variant.Null
    End Operator

    ''' <summary>
    ''' An Object that TryCastToVB6Variant accepts uses the variant-to-variant rules; anything else
    ''' is reduced by StrToDbl and follows the Double overload.
    ''' </summary>
    Public Shared Operator Or(ByVal var As VBLibrary.VB6Variant, ByVal obj As Object) As VBLibrary.VB6Variant
        Dim vb6VarObj As VBLibrary.VB6Variant
        If TryCastToVB6Variant(obj, vb6VarObj) Then
            Return var Or vb6VarObj
        Else
            Return var Or StrToDbl(obj)
        End If
    End Operator

    Public Shared Operator Or(ByVal obj As Object, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Or obj
    End Operator
#End Region

#Region "Xor"
    ''' <summary>
    ''' False returns var unchanged after CheckTrueFalseString, and Null stays Null. True becomes
    ''' -1S Xor var, which goes on through the Short and Double overloads to CInt(var) Xor -1, the
    ''' bitwise complement: 5 Xor True = -6 and 0 Xor True = -1.
    ''' </summary>
    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal num As Boolean) As VBLibrary.VB6Variant
        If var.IsNull Then Return var
        If Not num Then
            CheckTrueFalseString(var)
            Return var
        End If
        Return -1S Xor var
    End Operator

    Public Shared Operator Xor(ByVal num As Boolean, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Xor num
    End Operator

    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal num As Byte) As VBLibrary.VB6Variant
        Return var Xor CDbl(num)
    End Operator

    Public Shared Operator Xor(ByVal num As Byte, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Xor num
    End Operator

    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal num As Short) As VBLibrary.VB6Variant
        Return var Xor CDbl(num)
    End Operator

    Public Shared Operator Xor(ByVal num As Short, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Xor num
    End Operator

    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal num As Integer) As VBLibrary.VB6Variant
        Return var Xor CDbl(num)
    End Operator

    Public Shared Operator Xor(ByVal num As Integer, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Xor num
    End Operator

    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal num As Long) As VBLibrary.VB6Variant
        Return var Xor CDbl(num)
    End Operator

    Public Shared Operator Xor(ByVal num As Long, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Xor num
    End Operator

    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal num As Single) As VBLibrary.VB6Variant
        Return var Xor CDbl(num)
    End Operator

    Public Shared Operator Xor(ByVal num As Single, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Xor num
    End Operator

    ''' <summary>
    ''' Only 0 is short-circuited, returning var with its type kept, because Xor with -1 does depend
    ''' on var. Otherwise both sides go to Integer: 6 Xor 3 = 0110 Xor 0011 = 5.
    ''' </summary>
    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal num As Double) As VBLibrary.VB6Variant
        If var.IsNull Then Return var
        If num = 0 Then
            CheckTrueFalseString(var)
            Return var
        End If
        Return CInt(StrToDbl(var)) Xor CInt(num)
    End Operator

    Public Shared Operator Xor(ByVal num As Double, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Xor num
    End Operator

    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal num As Decimal) As VBLibrary.VB6Variant
        Return var Xor System.Convert.ToDouble(num)
    End Operator

    Public Shared Operator Xor(ByVal num As Decimal, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Xor System.Convert.ToDouble(num)
    End Operator

    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal num As System.DateTime) As VBLibrary.VB6Variant
        If var.IsNull Then Return var
        ' The date's CDbl6 value is rounded by CInt before the Xor, so no date ever
        ' short-circuits.
        Return CInt(StrToDbl(var)) Xor CInt(CDbl6(num))
    End Operator

    Public Shared Operator Xor(ByVal num As System.DateTime, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Xor num
    End Operator

    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal num As String) As VBLibrary.VB6Variant
        Return var Xor StrToDbl(num)
    End Operator

    Public Shared Operator Xor(ByVal num As String, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Xor num
    End Operator

    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal str As Char) As String
        ' As with Or, the Char takes the String path and the variant result is returned as text.
        Return CStr(var Xor CStr(str))
    End Operator

    Public Shared Operator Xor(ByVal str As Char, ByVal var As VBLibrary.VB6Variant) As String
        Return CStr(CStr(str) Xor var)
    End Operator

    ''' <summary>
    ''' A Boolean False or a numeric 0 on one side returns the other side as it is, type and Null
    ''' included, so False Xor Null is Null and 0 Xor a string returns that same string. These
    ''' checks run before the Null test. When neither applies, two non-null sides are rounded to
    ''' Integer and Xored, and otherwise the result is Null.
    ''' </summary>
    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal var2 As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        If var.VarType = Microsoft.VisualBasic.VariantType.Boolean AndAlso CBool(var.Value) = False Then
            StrToDbl(var2) 'Check is this expression even valid.
            Return var2
        End If
        If var2.VarType = Microsoft.VisualBasic.VariantType.Boolean AndAlso CBool(var2.Value) = False Then
            StrToDbl(var) 'Check is this expression even valid.
            Return var
        End If
        If var.IsNumeric AndAlso CDbl(var.Value) = 0 Then Return var2
        If var2.IsNumeric AndAlso CDbl(var2.Value) = 0 Then Return var
        If var.IsNull = False AndAlso var2.IsNull = False Then
            Return CInt(StrToDbl(var)) Xor CInt(StrToDbl(var2))
        End If
        Return VB6Variant.Null
    End Operator

    ''' <summary>
    ''' Objects convertible by TryCastToVB6Variant use the variant-to-variant rules; others are
    ''' reduced by StrToDbl to the Double overload.
    ''' </summary>
    Public Shared Operator Xor(ByVal var As VBLibrary.VB6Variant, ByVal obj As Object) As VBLibrary.VB6Variant
        Dim vb6VarObj As VBLibrary.VB6Variant
        If TryCastToVB6Variant(obj, vb6VarObj) Then
            Return var Xor vb6VarObj
        Else
            Return var Xor StrToDbl(obj)
        End If
    End Operator

    Public Shared Operator Xor(ByVal obj As Object, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return var Xor obj
    End Operator
#End Region

#Region "Mod"
    ''' <summary>
    ''' True becomes -1S and False 0S. So var Mod True is var Mod -1, which is 0 for any in-range
    ''' whole number, while var Mod False reaches an integral Mod by zero and throws
    ''' DivideByZeroException.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal num As Boolean) As VBLibrary.VB6Variant
        If var.IsNull Then Return var
        Return var Mod CShort(num)
    End Operator

    ''' <summary>
    ''' The Boolean becomes a Short dividend, and .NET Mod keeps the dividend's sign, so True Mod 3
    ''' is -1 Mod 3 = -1.
    ''' </summary>
    Public Shared Operator Mod(ByVal num As Boolean, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        If var.IsNull Then Return var
        Return CShort(num) Mod var
    End Operator

    ''' <summary>
    ''' A var already tagged Byte keeps a Byte result, so Byte 200 Mod 7 gives Byte 4. Any other tag
    ''' moves on to the Short overload, so the result widens only as far as var needs.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal num As Byte) As VBLibrary.VB6Variant
        If var.IsNull Then Return CType(var, VBLibrary.VB6Variant)
        If var.VarType = Microsoft.VisualBasic.VariantType.Byte Then
            Return CByte(CByte(var) Mod num)
        End If
        Return var Mod CShort(num)
    End Operator

    ''' <summary>
    ''' A Byte var gives a Byte result. Otherwise var is forced through CShort and the remainder
    ''' returned as Short, so a var outside Short range throws OverflowException here instead of
    ''' widening.
    ''' </summary>
    Public Shared Operator Mod(ByVal num As Byte, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        If var.IsNull Then Return CType(var, VBLibrary.VB6Variant)
        If var.VarType = Microsoft.VisualBasic.VariantType.Byte Then
            Return CByte(num Mod CByte(var))
        End If
        Return CShort(CByte(num) Mod CShort(CType(var, VBLibrary.VB6Variant)))
    End Operator

    ''' <summary>
    ''' A Byte or Short var keeps a Short result, so Byte 10 Mod 3S gives Short 1. Any other tag
    ''' goes to the Integer overload, whose conversion rounds a fractional var and returns an
    ''' Integer.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal num As Short) As VBLibrary.VB6Variant
        If var.IsNull Then Return CType(var, VBLibrary.VB6Variant)
        If var.VarType <> Microsoft.VisualBasic.VariantType.Byte AndAlso var.VarType <> Microsoft.VisualBasic.VariantType.Short Then
            Return var Mod CInt(num)
        End If
        Return CShort(CShort(var) Mod num)
    End Operator

    ''' <summary>
    ''' Mirrors the Short rule with num as dividend; a var tagged wider than Short widens the whole
    ''' operation to Integer.
    ''' </summary>
    Public Shared Operator Mod(ByVal num As Short, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        If var.IsNull Then Return CType(var, VBLibrary.VB6Variant)
        If var.VarType <> Microsoft.VisualBasic.VariantType.Byte AndAlso var.VarType <> Microsoft.VisualBasic.VariantType.Short Then
            Return CInt(num) Mod var
        End If
        Return CShort(CShort(num) Mod CShort(CType(var, VBLibrary.VB6Variant)))
    End Operator

    ''' <summary>
    ''' CType(var, VB6Variant) is an identity cast. CInt then uses the widening Integer conversion,
    ''' so var is rounded and the Integer remainder takes the sign of var.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal num As Integer) As VBLibrary.VB6Variant
        If var.IsNull Then Return CType(var, VBLibrary.VB6Variant)
        Return CInt(CType(var, VBLibrary.VB6Variant)) Mod num
    End Operator

    Public Shared Operator Mod(ByVal num As Integer, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        If var.IsNull Then Return CType(var, VBLibrary.VB6Variant)
        Return CInt(num) Mod CInt(CType(var, VBLibrary.VB6Variant))
    End Operator

    ''' <summary>
    ''' Long and Single pass through Double to the Double overload, which rounds to Integer. The
    ''' result is therefore an Integer, and a Long outside Integer range throws OverflowException.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal num As Long) As VBLibrary.VB6Variant
        Return var Mod CDbl(num)
    End Operator

    Public Shared Operator Mod(ByVal num As Long, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return CDbl(num) Mod var
    End Operator

    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal num As Single) As VBLibrary.VB6Variant
        Return var Mod CDbl(num)
    End Operator

    Public Shared Operator Mod(ByVal num As Single, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return CDbl(num) Mod var
    End Operator

    ''' <summary>
    ''' Both sides are rounded with CInt, halves to even, before the Integer Mod. When var converts
    ''' to 17, num 4.5 gives 17 Mod 4 = 1 and num 5.5 gives 17 Mod 6 = 5. A divisor that rounds to
    ''' 0, such as 0.4, throws DivideByZeroException.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal num As Double) As VBLibrary.VB6Variant
        If var.IsNull Then Return var
        Return CInt(StrToDbl(var)) Mod CInt(num)
    End Operator

    ''' <summary>
    ''' Mod is not commutative, so num stays the dividend: -7.0 against a var converting to 3 gives
    ''' -7 Mod 3 = -1.
    ''' </summary>
    Public Shared Operator Mod(ByVal num As Double, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        If var.IsNull Then Return var
        Return CInt(num) Mod CInt(StrToDbl(var))
    End Operator

    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal num As Decimal) As VBLibrary.VB6Variant
        Return var Mod System.Convert.ToDouble(num)
    End Operator

    Public Shared Operator Mod(ByVal num As Decimal, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return System.Convert.ToDouble(num) Mod var
    End Operator

    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal num As System.DateTime) As VBLibrary.VB6Variant
        ' The date is turned into a Double by CDbl6 and then obeys the Double rules, so both sides
        ' end up rounded to Integer.
        Return var Mod CDbl6(num)
    End Operator

    Public Shared Operator Mod(ByVal num As System.DateTime, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return CDbl6(num) Mod var
    End Operator

    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal num As String) As VBLibrary.VB6Variant
        ' The text is reduced by StrToDbl; the mirrored overload keeps it as the dividend.
        Return var Mod StrToDbl(num)
    End Operator

    Public Shared Operator Mod(ByVal num As String, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return StrToDbl(num) Mod var
    End Operator

    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal str As Char) As String
        ' The Char takes the String path, and the result comes back as text.
        Return CStr(var Mod CStr(str))
    End Operator

    Public Shared Operator Mod(ByVal str As Char, ByVal var As VBLibrary.VB6Variant) As String
        Return CStr(CStr(str) Mod var)
    End Operator

    ''' <summary>
    ''' A Null on either side returns that Null, the left side checked first. Otherwise both sides
    ''' are reduced and rounded to Integer, so two Byte variants still produce an Integer here.
    ''' </summary>
    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal var2 As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        If var.IsNull Then Return var
        If var2.IsNull Then Return var2
        Return CInt(StrToDbl(var)) Mod CInt(StrToDbl(var2))
    End Operator

    Public Shared Operator Mod(ByVal var As VBLibrary.VB6Variant, ByVal obj As Object) As VBLibrary.VB6Variant
        Dim vb6VarObj As VBLibrary.VB6Variant
        If TryCastToVB6Variant(obj, vb6VarObj) Then
            Return var Mod vb6VarObj
        Else
            Return var Mod StrToDbl(obj)
        End If
    End Operator

    ''' <summary>
    ''' The mirrored Object overload must keep obj as dividend in both branches, since Mod cannot
    ''' swap operands.
    ''' </summary>
    Public Shared Operator Mod(ByVal obj As Object, ByVal var As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Dim vb6VarObj As VBLibrary.VB6Variant
        If TryCastToVB6Variant(obj, vb6VarObj) Then
            Return vb6VarObj Mod var
        Else
            Return StrToDbl(obj) Mod var
        End If
    End Operator
#End Region

#Region "Implicit Casts --> ToType"
    ''' <summary>
    ''' A String variant goes through CBool on its text, which throws InvalidCastException for text
    ''' that is neither Boolean nor numeric. Every other variant is True only when it is non-null
    ''' and CDbl6 is nonzero, so Null converts to False.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As Boolean
        If var.VarType = Microsoft.VisualBasic.VariantType.String Then
            Return CBool(var.Value)
        Else
            Return Not var.IsNull AndAlso (CDbl6(var) <> 0.0#)
        End If
    End Operator

    ''' <summary>
    ''' Integral targets take the CDbl6 Double and convert it with CType. That rounds halves to
    ''' even, so 2.5 becomes 2 and 3.5 becomes 4, and a value outside the target range throws
    ''' OverflowException, e.g. 256 to Byte.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As Byte
        Return CType(CDbl6(var), Byte)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As Short
        Return CType(CDbl6(var), Short)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As Integer
        Return CType(CDbl6(var), Integer)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As Long
        Return CType(CDbl6(var), Long)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As Single
        Return CType(CDbl6(var), Single)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As Double
        Return CDbl6(var)
    End Operator

    ''' <summary>
    ''' A stored Decimal is returned as is to keep all its digits; anything else passes through
    ''' Double first.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As Decimal
        If TypeOf var.Value Is Decimal Then
            Return CType(var.Value, Decimal)
        Else
            Return CType(CDbl6(var), Decimal)
        End If
    End Operator

    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As System.DateTime
        ' A value that is neither numeric nor Empty goes through CDate6. Numeric and Empty values
        ' are counted as days from a fixed base tick count, and AddDays applies any fractional
        ' part as a time of day.
        If var.IsNumeric = False AndAlso var.IsEmpty = False Then Return CDate6(var.Value)
        Return (New System.DateTime(599264352000000000)).AddDays(CDbl6(var))
    End Operator

    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As String
        Return var.ToString
    End Operator

    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As System.Array
        ' Empty converts to Nothing. A value that is neither tagged as an array nor an array
        ' object raises TypeMismatch. A Nothing value skips the check and casts to Nothing.
        If var.IsEmpty Then Return Nothing
        If var.IsArray = False AndAlso var.Value IsNot Nothing AndAlso Not var.Value.GetType.IsArray Then VB6Errors.TypeMismatch(Nothing)
        Return CType(var.Value, Array)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As System.Drawing.Color
        ' The color goes through the Integer conversion first, so the variant is rounded to
        ' Integer before FromOleColor6 reads it.
        Return FromOleColor6(CType(var, Integer))
    End Operator

    Public Shared Widening Operator CType(ByVal var As VBLibrary.VB6Variant) As Collection
        ' A value that is not a Collection makes the cast throw InvalidCastException.
        Return CType(var.Value, Collection)
    End Operator
#End Region

#Region "Implicit Casts --> VB6Variant"
    ''' <summary>
    ''' Each primitive conversion lands in the matching private constructor, which sets the Type tag
    ''' directly instead of asking GetVarType.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal val As Boolean) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Byte) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Short) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Integer) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Long) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Single) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Double) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As Decimal) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As System.DateTime) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

    ''' <summary>
    ''' Strings use the private String constructor: Nothing becomes an empty String, and the Empty
    ''' and Missing sentinel texts are turned back into those states.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal val As String) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

    ''' <summary>
    ''' Array, DBNull and Collection have no private constructor of their own and go through
    ''' New(Object), where an array is cloned.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal val As Array) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As System.DBNull) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

    Public Shared Widening Operator CType(ByVal val As System.Drawing.Color) As VBLibrary.VB6Variant
        ' The color is stored as whatever ToOleColor6 returns. Reading it back as Color goes
        ' through the Integer conversion and FromOleColor6.
        Return New VB6Variant(ToOleColor6(val))
    End Operator

    Public Shared Widening Operator CType(ByVal val As Collection) As VBLibrary.VB6Variant
        Return New VB6Variant(val)
    End Operator

#Region "Array VB6Variant casting for OPTION_VB6SpecialArrayAssigment"
    ''' <summary>
    ''' Typed arrays use the Friend constructor. It clones the array through New(Object), then
    ''' overwrites the tag with the element type Or VariantType.Array.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal val() As Boolean) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Boolean Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val() As Byte) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Byte Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val() As Short) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Short Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val() As Integer) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Integer Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val() As Long) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Long Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val() As Single) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Single Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val() As Double) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Double Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val() As Decimal) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Decimal Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val() As System.DateTime) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Date Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val() As String) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.String Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val() As Object) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Object Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val() As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Variant Or VariantType.Array)
    End Operator

    ''' <summary>
    ''' Two-dimensional arrays get the same tag as one-dimensional ones, so the tag does not record
    ''' rank.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal val(,) As Boolean) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Boolean Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val(,) As Byte) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Byte Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val(,) As Short) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Short Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val(,) As Integer) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Integer Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val(,) As Long) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Long Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val(,) As Single) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Single Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val(,) As Double) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Double Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val(,) As Decimal) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Decimal Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val(,) As System.DateTime) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Date Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val(,) As String) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.String Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val(,) As Object) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Object Or VariantType.Array)
    End Operator

    Public Shared Widening Operator CType(ByVal val(,) As VBLibrary.VB6Variant) As VBLibrary.VB6Variant
        Return New VB6Variant(val, VariantType.Variant Or VariantType.Array)
    End Operator
#End Region
#End Region

#Region "Constructors"
    Public Sub New(ByVal vl As Object)
        'All variant data types flow through this method, except:
        '   Array.New(vl, System.Enum(type));
        '   UserDefined.struct;
        'These exceptions are handled explicitly.
        'Empty, Null, and Nothing are objects of type VB6Variant, so they come here too.

        If vl Is Nothing Then
            'This is the "Options Strict" assign of Nothing.
            Type = VariantType.Object
            Value = Nothing
            Exit Sub
        End If

        ' Copying another variant makes an array independent by cloning it. The tag is then
        ' recomputed from the array's runtime type, so a tag set by the Friend constructor is not
        ' carried over.
        If TypeOf (vl) Is VB6Variant Then
            Dim valVarct As VB6Variant = DirectCast(vl, VB6Variant)
            If valVarct.IsArray Then
                ' Array.Clone is shallow: the copy is a new array, but reference-type elements are
                ' still shared with the source.
                Value = DirectCast(valVarct.Value, System.Array).Clone()
                Type = GetVarType(valVarct.Value.GetType)
            ElseIf valVarct.IsEmpty Then
                ' Empty is held as the UserDefinedType tag with an empty string value, the same
                ' pair the IsEmpty6 branch and the private String constructor produce.
                Type = VariantType.UserDefinedType
                Value = ""
            Else
                Value = valVarct.Value
                Type = valVarct.VarType
            End If
            Exit Sub
        End If

        'We don't yet care that only 12 of them can be represented:
        If TypeOf (vl) Is String OrElse vl.GetType.IsValueType Then
            'All these are useless in a pure Select function, since they never match "Case vbNull" and other such values,
            If Not vl.Equals(Empty6) AndAlso Not vl.Equals(Null6) AndAlso Not vl.Equals(Missing6) Then
                Type = GetVarType(vl.GetType)
                Value = vl
                Exit Sub
            End If
        End If
        'Now these non-single type values can start loading:
        If IsEmpty6(vl) Then
            Type = VariantType.UserDefinedType
            Value = "" 'Necessary to recognize IsEmpty6(var)=True after passing by value.
        ElseIf IsNull6(vl) Then
            Type = VariantType.Null
            Value = vl
        ElseIf IsMissing6(vl) Then
            Type = VariantType.Error
            ' Missing is held as an Error-tagged sentinel text ending in two control characters,
            ' and the private String constructor maps that same text back to this state.
            Value = "(Missing Value)" & ChrW(11) & ChrW(12)
        ElseIf IsError6(vl) Then
            Type = VariantType.Error
            Value = vl
        ElseIf TypeOf vl Is Array Then
            ' Clone gives the variant its own array, so later writes to the caller's array do not
            ' show through the variant.
            Type = GetVarType(vl.GetType)
            Value = CType(vl, Array).Clone() 'This assigns both Byte() and VB6Array statements. For constructors see vb6array.new(valVariant, type).
        Else
            Type = GetVarType(vl.GetType)
            Value = vl
        End If
    End Sub
    Friend Sub New(ByVal vl As Object, ByVal vType As VariantType)
        'Variant copy constructor.
        '   The value is copied from vl, and the variant type is then set to vType.
        Me.New(vl)
        ' Type is assigned after Me.New(vl) has run, so vType replaces whatever GetVarType chose,
        ' even for a cloned array.
        Type = vType
    End Sub

    'Custom Array assignments in .NET, ordinary array assignment are done by the method above
    Public Sub New(ByVal vl As System.Array, ByVal ty As System.Type)
        ' Unlike New(Object), this stores the caller's array without cloning, so both share it.
        ' The tag comes from ty rather than from vl.
        Value = vl
        Type = GetVarType(ty) Or VariantType.Array
    End Sub

    Private ReadOnly Property ExplicitlyCreated() As Boolean
        Get
            ' Type stays zero in a structure that never went through a constructor, so a nonzero
            ' tag marks a variant built by one.
            Return Type <> 0
        End Get
    End Property

    ''' <summary>
    ''' The sentinel texts are matched exactly, control characters included. Any other text, the
    ''' empty string among them, stays a plain String.
    ''' </summary>
    Private Sub New(ByVal vl As String)
        'All reference types flow through this method.

        If vl Is Nothing Then
            Type = VariantType.String
            Value = ""
        ElseIf ("(Empty Value)" & ChrW(11) & ChrW(12)).Equals(vl) Then
            Type = VariantType.UserDefinedType
            Value = ""
        ElseIf ("(Missing Value)" & ChrW(11) & ChrW(12)).Equals(vl) Then
            Type = VariantType.Error
            Value = "(Missing Value)" & ChrW(11) & ChrW(12)
        Else
            Type = VariantType.String
            Value = vl
        End If
    End Sub

    Private Sub New(ByVal vl As Boolean)
        Type = VariantType.Boolean
        Value = vl
    End Sub

    Private Sub New(ByVal vl As Byte)
        Type = VariantType.Byte
        Value = vl
    End Sub

    ''' <summary>
    ''' Char keeps its own Char tag; the Char operators turn it into a one-character String before
    ''' any arithmetic.
    ''' </summary>
    Private Sub New(ByVal vl As Char)
        Type = VariantType.Char
        Value = vl
    End Sub

    Private Sub New(ByVal vl As Short)
        Type = VariantType.Short
        Value = vl
    End Sub

    Private Sub New(ByVal vl As Integer)
        Type = VariantType.Integer
        Value = vl
    End Sub

    Private Sub New(ByVal vl As Long)
        Type = VariantType.Long
        Value = vl
    End Sub

    Private Sub New(ByVal vl As Single)
        Type = VariantType.Single
        Value = vl
    End Sub

    Private Sub New(ByVal vl As Decimal)
        Type = VariantType.Decimal
        Value = vl
    End Sub

    Private Sub New(ByVal vl As Double)
        Type = VariantType.Double
        Value = vl
    End Sub

    Private Sub New(ByVal vl As System.DateTime)
        Type = VariantType.Date
        Value = vl
    End Sub
#End Region

    ''' <summary>
    ''' A Value implementing IEnumerable, such as an array, a Collection or a String, supplies its
    ''' own enumerator, so For Each over a string variant walks its characters. Other objects raise
    ''' runtime error 438, and non-objects raise ObjectRequired.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Dim enum1 As IEnumerable = TryCast(Value, IEnumerable)
        If enum1 IsNot Nothing Then Return enum1.GetEnumerator
        If Value IsNot Nothing AndAlso IsObject6(Value) Then
            Err.Raise(438)
        Else
            VB6Errors.ObjectRequired(Nothing)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Each overload widens to Double and defers to CompareTo(Double). CDbl(True) is -1, so True
    ''' compares like -1 and False like 0.
    ''' </summary>
    Public Function CompareTo(ByVal num As Boolean) As VB6Variant
        Return CompareTo(CDbl(num))
    End Function
    Public Function CompareTo(ByVal num As Byte) As VB6Variant
        Return CompareTo(CDbl(num))
    End Function
    Public Function CompareTo(ByVal num As Short) As VB6Variant
        Return CompareTo(CDbl(num))
    End Function
    Public Function CompareTo(ByVal num As Integer) As VB6Variant
        Return CompareTo(CDbl(num))
    End Function
    Public Function CompareTo(ByVal num As Long) As VB6Variant
        Return CompareTo(CDbl(num))
    End Function

End Structure
