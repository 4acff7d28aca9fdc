' Defines VB6-style subtraction, multiplication and the variant-plus-variant addition for
' VB6Variant, with Null propagating through every operator and Empty acting as zero. The
' variant-with-variant operators switch on the left operand's VarType, convert its Value to a
' matching .NET type, and re-enter operator resolution with that typed value and the right-hand
' variant. Subtraction of a typed number is rewritten as addition of its negation, and
' typed-minus-variant as negated variant plus number, so both depend on addition and unary
' negation. Each typed multiplication overload has its own VarType switch, and the
' reversed-operand overloads swap their arguments because multiplication commutes.
Imports System.Collections.Generic

Partial Public Structure VB6Variant
    Implements IEnumerable, IConvertible

#Region "Fields"

#End Region

#Region "Generic operators"

    Public Shared Operator +(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        ' Null on the right is checked before the left is looked at, so a Null right operand
        ' yields Null whatever the left holds, including a String or Date.
        If var2.VarType = VariantType.Null Then Return var2
        Select Case var.VarType
            ' Empty is the additive identity: the right operand comes back unchanged, with its own
            ' VarType, so Empty + 5 is simply the variant 5.
            Case VariantType.Empty
                Return var2
            Case VariantType.Null
                Return var
            ' Boolean shares the Short path, and CShort(True) is -1, so True + 1 works out as -1 +
            ' 1 = 0.
            Case VariantType.Short, VariantType.Boolean
                Return CShort(var.Value) + var2
            Case VariantType.Integer
                Return CInt(var.Value) + var2
            Case VariantType.Single
                Return CSng(var.Value) + var2
            Case VariantType.Double
                Return CDbl(var.Value) + var2
            ' Currency and Decimal are summed in Decimal arithmetic. The result keeps the left
            ' VarType unless the right operand is Decimal, which promotes it to Decimal. Any right
            ' type not listed below leaves both Select blocks and reaches the type-mismatch call.
            Case VariantType.Currency, VariantType.Decimal
                Select Case var2.VarType
                    Case VariantType.Empty
                        Return var
                    Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency, VariantType.Date, VariantType.String, VariantType.Boolean, VariantType.[Byte], VariantType.Long
                        Return New VB6Variant(CDec(var.Value) + VB6Methods.CDec6(var2.Value), var.VarType)
                    Case VariantType.Decimal
                        Return New VB6Variant(CDec(var.Value) + CDec(var2.Value), VariantType.Decimal)
                End Select
            Case VariantType.Date
                Return CDate(var.Value) + var2
            Case VariantType.String
                Return CStr(var.Value) + var2
            Case VariantType.Byte
                Return CByte(var.Value) + var2
            Case VariantType.Long
                Return CLng(var.Value) + var2
        End Select
        ' Reached for any left VarType not handled above, and from the Currency/Decimal branch.
        ' The following Return gives the operator a value on every path; Nothing here is the
        ' structure's default value.
        VB6Errors.TypeMismatch(Nothing)
        Return Nothing
    End Operator

    ''' <summary>
    ''' If the object can be wrapped as a variant, variant addition decides the result. Otherwise a
    ''' String variant is concatenated with it using &amp;, and any other variant gets the object
    ''' converted to Double by CDbl6.
    ''' </summary>
    Public Shared Operator +(ByVal var As VB6Variant, ByVal num As Object) As VB6Variant
        Dim var2 As New VB6Variant
        If TryCastToVB6Variant(num, var2) Then
            Return var + var2
        ElseIf var.VarType = VariantType.String Then
            Return var & num
        Else
            Return var + VB6Methods.CDbl6(num)
        End If
    End Operator

    ''' <summary>
    ''' A convertible object stays on the left, so its own VarType drives the dispatch. Anything
    ''' else is handed to the variant-plus-object overload with the operands swapped, so the
    ''' variant's text comes first if that path concatenates.
    ''' </summary>
    Public Shared Operator +(ByVal num As Object, ByVal var As VB6Variant) As VB6Variant
        Dim var2 As New VB6Variant
        If TryCastToVB6Variant(num, var2) Then
            Return var2 + var
        Else
            Return var + num
        End If
    End Operator

    ''' <summary>
    ''' Boolean goes through Short, so True counts as -1 and 5 - True gives 6.
    ''' </summary>
    Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        Return var - CShort(num)
    End Operator

    ''' <summary>
    ''' Computed as negated variant plus number. For example, True - variant 2 becomes -2 + True,
    ''' which is -2 + -1 = -3.
    ''' </summary>
    Public Shared Operator -(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        Return -var + num
    End Operator

    ''' <summary>
    ''' Each typed subtraction below adds the negated number, so the Null, Empty and type rules of
    ''' addition apply unchanged.
    ''' </summary>
    Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Return var + -num
    End Operator

    ''' <summary>
    ''' Computed as (-var) + num. For example, 3 - variant 5 becomes -5 + 3 = -2.
    ''' </summary>
    Public Shared Operator -(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return -var + num
    End Operator

    Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Short) As VB6Variant
        Return var + -num
    End Operator

    Public Shared Operator -(ByVal num As Short, ByVal var As VB6Variant) As VB6Variant
        Return -var + num
    End Operator

    Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Integer) As VB6Variant
        Return var + -num
    End Operator

    Public Shared Operator -(ByVal num As Integer, ByVal var As VB6Variant) As VB6Variant
        Return -var + num
    End Operator

    Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Long) As VB6Variant
        Return var + -num
    End Operator

    Public Shared Operator -(ByVal num As Long, ByVal var As VB6Variant) As VB6Variant
        Return -var + num
    End Operator

    Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Return var + -num
    End Operator

    Public Shared Operator -(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return -var + num
    End Operator

    Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        Return var + -num
    End Operator

    Public Shared Operator -(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return -var + num
    End Operator

    Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return var + -num
    End Operator

    Public Shared Operator -(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return -var + num
    End Operator

    ''' <summary>
    ''' Strings that IsInteger accepts are subtracted through the Integer overload. Every other
    ''' string is parsed with StrToDbl and subtracted as a Double.
    ''' </summary>
    Public Shared Operator -(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        If IsInteger(num) Then
            Return var - CInt(num)
        Else
            Return var - StrToDbl(num)
        End If
    End Operator

    ''' <summary>
    ''' The string is converted in the same way and then used as the left operand, so the
    ''' typed-minus-variant rewrite (-var + num) produces the result.
    ''' </summary>
    Public Shared Operator -(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        If IsInteger(num) Then
            Return CInt(num) - var
        Else
            Return StrToDbl(num) - var
        End If
    End Operator

    ''' <summary>
    ''' The Char is treated as a one-character String. The variant result is then turned back into
    ''' text with CStr, so this overload returns a String and not a VB6Variant.
    ''' </summary>
    Public Shared Operator -(ByVal var As VB6Variant, ByVal str As Char) As String
        Return CStr(var - CStr(str))
    End Operator

    Public Shared Operator -(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(CStr(str) - var)
    End Operator

    ''' <summary>
    ''' Mirrors variant addition. Each typed left value is passed to a typed-minus-variant overload,
    ''' which computes it as -var2 + value.
    ''' </summary>
    Public Shared Operator -(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        If var2.VarType = VariantType.Null Then Return var2
        Select Case var.VarType
            ' Empty minus x is the negation of x, so Empty - 4 gives -4.
            Case VariantType.Empty
                Return -var2
            Case VariantType.Null
                Return var
            Case VariantType.Short, VariantType.Boolean
                Return CShort(var.Value) - var2
            Case VariantType.Integer
                Return CInt(var.Value) - var2
            Case VariantType.Single
                Return CSng(var.Value) - var2
            Case VariantType.Double
                Return VB6Methods.CDbl6(var.Value) - var2
            Case VariantType.Currency, VariantType.Decimal
                ' Currency and Decimal both continue as a plain Decimal minus variant. Unlike
                ' addition, no VB6Variant is built here to keep the left VarType.
                Return CDec(var.Value) - var2
            Case VariantType.Date
                ' Date minus Date is the Double number of days between them. Date minus
                ' anything else moves the date back by that many days and keeps the result a
                ' Date. For example, a Date minus 1.5 goes back one day and twelve hours.
                If var2.VarType = VariantType.Date Then Return CDate(var.Value).ToOADate() - CDate(var2.Value).ToOADate()
                Return CDate(var.Value).AddDays(-var2.ToNumber())
            Case VariantType.String
                ' The left string is always parsed with StrToDbl. IsInteger is not consulted here,
                ' unlike the string-minus-variant overload.
                Return StrToDbl(var.Value) - var2
            Case VariantType.Byte
                Return CByte(var.Value) - var2
            Case VariantType.Long
                Return CLng(var.Value) - var2
        End Select
        ' Any left VarType without a case above ends here; the Return after it only supplies the
        ' default structure value.
        VB6Errors.TypeMismatch(Nothing)
        Return Nothing
    End Operator

    ''' <summary>
    ''' Wrapped objects use variant subtraction. Strings are parsed with StrToDbl, and everything
    ''' else is converted with CDbl6 and subtracted as a Double.
    ''' </summary>
    Public Shared Operator -(ByVal var As VB6Variant, ByVal num As Object) As VB6Variant
        Dim var2 As New VB6Variant
        If TryCastToVB6Variant(num, var2) Then
            Return var - var2
        ElseIf TypeOf num Is String Then
            Return var - StrToDbl(CStr(num))
        Else
            Return var - VB6Methods.CDbl6(num)
        End If
    End Operator

    ''' <summary>
    ''' Written as the negation of variant minus object. For example, 10 - variant 4 becomes -(4 -
    ''' 10) = 6.
    ''' </summary>
    Public Shared Operator -(ByVal num As Object, ByVal var As VB6Variant) As VB6Variant
        Return -(var - num)
    End Operator

    ''' <summary>
    ''' Boolean becomes Short before multiplying, so True multiplies as -1.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        Return var * CShort(num)
    End Operator

    ''' <summary>
    ''' Multiplication commutes, so the reversed overloads in this region just swap their operands.
    ''' </summary>
    Public Shared Operator *(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    ''' <summary>
    ''' Empty counts as zero and Null is returned as it is. Every other supported VarType is
    ''' converted and multiplied by num with ordinary .NET arithmetic, so the result type follows
    ''' VB's usual widening between the two operand types.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty
                Return 0 * num
            Case VariantType.Null
                Return var
            Case VariantType.Short, VariantType.Boolean
                Return CShort(var.Value) * num
            Case VariantType.Integer
                Return CInt(var.Value) * num
            Case VariantType.Single
                Return CSng(var.Value) * num
            Case VariantType.Double
                Return CDbl(var.Value) * num
            Case VariantType.Currency, VariantType.Decimal
                ' Currency and Decimal are multiplied in Decimal, and the result keeps the left
                ' operand's VarType.
                Return New VB6Variant(CDec(var.Value) * num, var.VarType)
            Case VariantType.Date
                ' A Date is multiplied as its numeric serial value obtained through CDbl6.
                Return VB6Methods.CDbl6(var.Value) * num
            Case VariantType.String
                ' String variants are parsed with StrToDbl, so any text becomes a Double factor
                ' before multiplying.
                Return StrToDbl(var.Value) * num
            Case VariantType.Byte
                Return CByte(var.Value) * num
            Case VariantType.Long
                Return CLng(var.Value) * num
            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    Public Shared Operator *(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    ''' <summary>
    ''' Same dispatch as the Byte overload, with the Short factor.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Short) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty
                Return 0 * num
            Case VariantType.Null
                Return var
            Case VariantType.Short, VariantType.Boolean
                Return CShort(var.Value) * num
            Case VariantType.Integer
                Return CInt(var.Value) * num
            Case VariantType.Single
                Return CSng(var.Value) * num
            Case VariantType.Double
                Return CDbl(var.Value) * num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) * num, var.VarType)
            Case VariantType.Date
                Return VB6Methods.CDbl6(var.Value) * num
            Case VariantType.String
                Return StrToDbl(var.Value) * num
            Case VariantType.Byte
                Return CByte(var.Value) * num
            Case VariantType.Long
                Return CLng(var.Value) * num
            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    Public Shared Operator *(ByVal num As Short, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Integer) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty
                Return 0 * num
            Case VariantType.Null
                Return var
            Case VariantType.Short, VariantType.Boolean
                Return CShort(var.Value) * num
            Case VariantType.Integer
                Return CInt(var.Value) * num
            Case VariantType.Single
                Return CSng(var.Value) * num
            Case VariantType.Double
                Return CDbl(var.Value) * num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) * num, var.VarType)
            Case VariantType.Date
                Return VB6Methods.CDbl6(var.Value) * num
            Case VariantType.String
                Return StrToDbl(var.Value) * num
            Case VariantType.Byte
                Return CByte(var.Value) * num
            Case VariantType.Long
                Return CLng(var.Value) * num
            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    Public Shared Operator *(ByVal num As Integer, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    ''' <summary>
    ''' The Long literal 0L makes the Empty result a Long zero, matching num's type.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Long) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty
                Return 0L * num
            Case VariantType.Null
                Return var
            Case VariantType.Short, VariantType.Boolean
                Return CShort(var.Value) * num
            Case VariantType.Integer
                Return CInt(var.Value) * num
            Case VariantType.Single
                Return CSng(var.Value) * num
            Case VariantType.Double
                Return CDbl(var.Value) * num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) * num, var.VarType)
            Case VariantType.Date
                Return VB6Methods.CDbl6(var.Value) * num
            Case VariantType.String
                Return StrToDbl(var.Value) * num
            Case VariantType.Byte
                Return CByte(var.Value) * num
            Case VariantType.Long
                Return CLng(var.Value) * num
            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    Public Shared Operator *(ByVal num As Long, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    ''' <summary>
    ''' Unlike the integer overloads, Currency and Decimal split here. A Currency product is
    ''' converted to Double, while Decimal keeps the Decimal VarType.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty
                Return 0.0F * num
            Case VariantType.Null
                Return var
            Case VariantType.Short, VariantType.Boolean
                Return CShort(var.Value) * num
            Case VariantType.Integer
                Return CInt(var.Value) * num
            Case VariantType.Single
                Return CSng(var.Value) * num
            Case VariantType.Double
                Return CDbl(var.Value) * num
            Case VariantType.Currency
                Return CDbl(CDec(var.Value) * num)
            Case VariantType.Date
                Return VB6Methods.CDbl6(var.Value) * num
            Case VariantType.String
                Return StrToDbl(var.Value) * num
            Case VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) * num, VariantType.Decimal)
            Case VariantType.Byte
                Return CByte(var.Value) * num
            Case VariantType.Long
                Return CLng(var.Value) * num
            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    Public Shared Operator *(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    ''' <summary>
    ''' A Currency product is returned without conversion. For Decimal, num is converted with CDec
    ''' first, so that product is computed in Decimal arithmetic.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty
                Return 0.0R * num
            Case VariantType.Null
                Return var
            Case VariantType.Short, VariantType.Boolean
                Return CShort(var.Value) * num
            Case VariantType.Integer
                Return CInt(var.Value) * num
            Case VariantType.Single
                Return CSng(var.Value) * num
            Case VariantType.Double
                Return CDbl(var.Value) * num
            Case VariantType.Currency
                Return CDec(var.Value) * num
            Case VariantType.Date
                Return VB6Methods.CDbl6(var.Value) * num
            Case VariantType.String
                Return StrToDbl(var.Value) * num
            Case VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) * CDec(num), VariantType.Decimal)
            Case VariantType.Byte
                Return CByte(var.Value) * num
            Case VariantType.Long
                Return CLng(var.Value) * num
            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    Public Shared Operator *(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    ''' <summary>
    ''' Integer-like types and Currency give a product tagged with CurrencyVariantType. Single,
    ''' Double, Date and String depend on TreatCurrencyAsDecimal: Double arithmetic when it is
    ''' False, Decimal when it is True.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty
                Return 0D * num
            Case VariantType.Null
                Return var
            Case VariantType.Short, VariantType.Integer, VariantType.Currency, VariantType.Boolean, VariantType.Byte, VariantType.Long
                Return New VB6Variant(CDec(var.Value) * num, CurrencyVariantType)
            Case VariantType.Single, VariantType.Double, VariantType.Date, VariantType.String
                If Not TreatCurrencyAsDecimal Then
                    Return New VB6Variant(VB6Methods.CDbl6(var.Value) * CDbl(num), VariantType.Double)
                Else
                    Return New VB6Variant(VB6Methods.CDec6(var.Value) * num, VariantType.Decimal)
                End If
            Case VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) * num, VariantType.Decimal)
            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    Public Shared Operator *(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    ''' <summary>
    ''' The Date factor is used as its numeric serial. Empty yields 0 whatever the date is.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As Date) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty
                Return 0
            Case VariantType.Null
                Return var
            ' Date is not in this list, so a Date variant times a Date falls to Case Else and
            ' reports a type mismatch.
            Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency, VariantType.String, VariantType.Boolean, VariantType.Byte, VariantType.Long
                Return VB6Methods.CDbl6(var.Value) * VB6Methods.CDbl6(num)
            Case VariantType.Decimal
                ' A Decimal variant keeps Decimal precision by converting the date with CDec6 and
                ' not CDbl6.
                Return New VB6Variant(CDec(var.Value) * VB6Methods.CDec6(num), VariantType.Decimal)
            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return Nothing
        End Select
    End Operator

    Public Shared Operator *(ByVal num As Date, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    ''' <summary>
    ''' As in subtraction, strings accepted by IsInteger multiply through the Integer overload, and
    ''' all others multiply as the Double from StrToDbl.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal num As String) As VB6Variant
        If IsInteger(num) Then
            Return var * CInt(num)
        Else
            Return var * StrToDbl(num)
        End If
    End Operator

    Public Shared Operator *(ByVal num As String, ByVal var As VB6Variant) As VB6Variant
        Return var * num
    End Operator

    ''' <summary>
    ''' The Char becomes a one-character String, and the variant product is returned as text through
    ''' CStr.
    ''' </summary>
    Public Shared Operator *(ByVal var As VB6Variant, ByVal str As Char) As String
        Return CStr(var * CStr(str))
    End Operator

    Public Shared Operator *(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(CStr(str) * var)
    End Operator

#End Region

End Structure
