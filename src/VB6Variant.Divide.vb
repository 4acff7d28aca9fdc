' Implements VB6-style Variant multiplication (*), floating division (/) and integer division (\)
' for VB6Variant, both between two variants and between a variant and a CLR primitive. Overloads
' that take a primitive pick the CLR type of the computation from the variant's VarType, so the
' result kind (Single, Double or Decimal) follows the operand types. The Boolean, Byte, Short,
' Long, String, Char and Object overloads only convert that operand and forward to the Single,
' Double, Decimal, Integer or String overloads, which do the arithmetic. The variant-by-variant
' operators convert the left operand to a primitive and re-dispatch on the right one. Null
' operands come back as Null, Empty or zero divisors go to RaiseDivisionByZeroError, and
' unsupported variant types go to VB6Errors.TypeMismatch.
Partial Public Structure VB6Variant
    Implements System.Collections.IEnumerable, IConvertible

    ''' <summary>
    ''' Converts the left operand to a CLR value chosen by its VarType and re-dispatches to the *
    ''' overload for that value and var2, so the right operand's type decides the final computation.
    ''' Currency and Decimal are handled inline because their result type depends on both sides.
    ''' </summary>
    Public Shared Operator *(ByVal [var] As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant

        ' Note that Err.Raise 507 ("An exception occurred...") is *not* raised 
        ' when one of these variants contains a Date value, String value or a 
        ' Boolean value and the other contains an Empty value. The variant's 
        ' value then defaults to 0 or "" before the calculation occurs.

        Dim v1 As Microsoft.VisualBasic.VariantType, v2 As Microsoft.VisualBasic.VariantType

        ' Assume that one of the variants is NULL
        If var2.IsNull Then Return var2

        v1 = var.VarType
        Select Case v1
            ' Empty becomes the Integer 0 and is multiplied by var2, so the zero takes on var2's
            ' numeric kind instead of staying Empty.
            Case Microsoft.VisualBasic.VariantType.Empty
                ' when one variant's value is Empty, that value defaults to the data type
                ' of the other variant before the calculation occurs.
                Return 0 * var2

            Case Microsoft.VisualBasic.VariantType.Null
                Return var

            ' Boolean shares the Short path, so True enters as CShort(True) = -1; True * 3 gives
            ' -3.
            Case Microsoft.VisualBasic.VariantType.Short, Microsoft.VisualBasic.VariantType.Boolean
                Return CShort(var.Value) * var2

            Case Microsoft.VisualBasic.VariantType.Integer
                Return CInt(var.Value) * var2

            Case Microsoft.VisualBasic.VariantType.Single
                Return CSng(var.Value) * var2

            Case Microsoft.VisualBasic.VariantType.Double
                Return CDbl(var.Value) * var2

            ' Currency times any non-Decimal value is computed in floating point through CDbl6,
            ' while a Decimal on either side keeps a Decimal result. For example, Currency 1.5 *
            ' Integer 4 goes through CDbl6 and gives 6, whereas Currency 1.5 * Decimal 4 gives
            ' Decimal 6.
            Case Microsoft.VisualBasic.VariantType.Currency, Microsoft.VisualBasic.VariantType.Decimal
                ' VarType 0 is VariantType.Empty; with an Empty right side the product is a zero
                ' tagged with the left operand's own Currency or Decimal type.
                If var2.VarType <> 0 Then ' If var2.VarType = Microsoft.VisualBasic.VariantType.Empty then (returns default decimal value)
                    v2 = var2.VarType
                    If v1 <> Microsoft.VisualBasic.VariantType.Decimal AndAlso v2 <> Microsoft.VisualBasic.VariantType.Decimal Then
                        ' Return Currencies
                        Return VB6Methods.CDbl6(CDbl(CDec(var.Value)) * VB6Methods.CDbl6(var2.Value))
                    End If
                    Return New VB6Variant(CDec(var.Value) * CDec(var2.Value), Microsoft.VisualBasic.VariantType.Decimal)
                End If
                Return New VB6Variant(0, v1)

            ' Dates multiply by their numeric value from CDbl6, and strings are parsed by
            ' StrToDbl, so neither produces a Date or String result.
            Case Microsoft.VisualBasic.VariantType.Date
                Return (VB6Methods.CDbl6(var.Value) * var2)

            Case Microsoft.VisualBasic.VariantType.String
                Return (StrToDbl(var.Value) * var2)

            Case Microsoft.VisualBasic.VariantType.Byte
                Return CByte(var.Value) * var2

            Case Microsoft.VisualBasic.VariantType.Long
                Return CLng(var.Value) * var2

            ' VarTypes not listed, such as Object or Error, report a type mismatch; the empty
            ' variant is returned only if TypeMismatch hands control back.
            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return New VB6Variant()
        End Select
    End Operator

    ''' <summary>
    ''' A value that TryCastToVB6Variant accepts takes the variant-by-variant path; otherwise
    ''' strings are parsed with StrToDbl and all other values go through CDbl6 before multiplying.
    ''' </summary>
    Public Shared Operator *(ByVal [var] As VB6Variant, ByVal num As Object) As VB6Variant
        Dim v As VB6Variant = Nothing
        If TryCastToVB6Variant(num, v) Then
            Return [var] * v
        ElseIf TypeOf num Is String Then
            Return [var] * StrToDbl(num)
        Else
            Return [var] * VB6Methods.CDbl6(num)
        End If
    End Operator

    ''' <summary>
    ''' Multiplication is treated as commutative: the operands are swapped and handled by the
    ''' variant-first overload.
    ''' </summary>
    Public Shared Operator *(ByVal num As Object, ByVal [var] As VB6Variant) As VB6Variant
        Return [var] * num
    End Operator

    ''' <summary>
    ''' The Boolean divisor is converted to match the variant: Single keeps Single, Decimal keeps
    ''' Decimal, a String variant uses StrToDbl on the Boolean wrapped as a variant, and everything
    ''' else divides as Double. VB converts True to -1, so Single 3 / True is 3 / -1 = -3.
    ''' </summary>
    Public Shared Operator /(ByVal [var] As VB6Variant, ByVal num As Boolean) As VB6Variant
        Select Case [var].VarType
            Case Microsoft.VisualBasic.VariantType.Single
                Return [var] / CSng(CShort(num))

            Case Microsoft.VisualBasic.VariantType.String
                Return [var] / StrToDbl(CType(num, VB6Variant))

            Case Microsoft.VisualBasic.VariantType.Decimal
                Return [var] / CDec(CShort(num))

            Case Else
                Return [var] / CDbl(num)
        End Select
    End Operator

    ''' <summary>
    ''' Mirror of the Boolean-divisor overload; True / Double 4 computes -1 / 4 = -0.25 through the
    ''' Double-first overload.
    ''' </summary>
    Public Shared Operator /(ByVal num As Boolean, ByVal [var] As VB6Variant) As VB6Variant
        Select Case [var].VarType
            Case Microsoft.VisualBasic.VariantType.Single
                Return CSng(CShort(num)) / [var]

            Case Microsoft.VisualBasic.VariantType.String
                Return StrToDbl(CType(num, VB6Variant)) / [var]

            Case Microsoft.VisualBasic.VariantType.Decimal
                Return CDec(num) / [var]

            Case Else
                Return CDbl(num) / [var]
        End Select
    End Operator

    ''' <summary>
    ''' The Byte, Short and Integer overloads only widen the primitive to the variant's preferred
    ''' type and forward to the Single, Double or Decimal overload, which performs the Null, zero
    ''' and type checks.
    ''' </summary>
    Public Shared Operator /(ByVal [var] As VB6Variant, ByVal num As Byte) As VB6Variant
        Select Case [var].VarType
            Case Microsoft.VisualBasic.VariantType.Single
                Return [var] / CSng(num)

            Case Microsoft.VisualBasic.VariantType.String
                Return [var] / StrToDbl(CType(num, VB6Variant))

            Case Microsoft.VisualBasic.VariantType.Decimal
                Return [var] / CDec(num)

            Case Else
                Return [var] / CDbl(num)
        End Select
    End Operator

    Public Shared Operator /(ByVal num As Byte, ByVal [var] As VB6Variant) As VB6Variant
        Select Case [var].VarType
            Case Microsoft.VisualBasic.VariantType.Single
                Return CSng(num) / [var]

            Case Microsoft.VisualBasic.VariantType.String
                Return StrToDbl(CType(num, VB6Variant)) / [var]

            Case Microsoft.VisualBasic.VariantType.Decimal
                Return CDec(num) / [var]

            Case Else
                Return CDbl(num) / [var]
        End Select
    End Operator

    Public Shared Operator /(ByVal [var] As VB6Variant, ByVal num As Short) As VB6Variant
        Select Case [var].VarType
            Case Microsoft.VisualBasic.VariantType.Single
                Return [var] / CSng(num)

            Case Microsoft.VisualBasic.VariantType.String
                Return [var] / StrToDbl(CType(num, VB6Variant))

            Case Microsoft.VisualBasic.VariantType.Decimal
                Return [var] / CDec(num)

            Case Else
                Return [var] / CDbl(num)
        End Select
    End Operator

    Public Shared Operator /(ByVal num As Short, ByVal [var] As VB6Variant) As VB6Variant
        Select Case [var].VarType
            Case Microsoft.VisualBasic.VariantType.Single
                Return CSng(num) / [var]

            Case Microsoft.VisualBasic.VariantType.String
                Return StrToDbl(CType(num, VB6Variant)) / [var]

            Case Microsoft.VisualBasic.VariantType.Decimal
                Return CDec(num) / [var]

            Case Else
                Return CDbl(num) / [var]
        End Select
    End Operator

    ''' <summary>
    ''' There is no Single case here, so a Single variant divided by an Integer goes to the Double
    ''' overload and yields a Double rather than a Single.
    ''' </summary>
    Public Shared Operator /(ByVal [var] As VB6Variant, ByVal num As Integer) As VB6Variant
        Select Case [var].VarType
            Case Microsoft.VisualBasic.VariantType.String
                Return [var] / StrToDbl(CType(num, VB6Variant))

            Case Microsoft.VisualBasic.VariantType.Decimal
                Return [var] / CDec(num)

            Case Else
                Return [var] / CDbl(num)
        End Select
    End Operator

    Public Shared Operator /(ByVal num As Integer, ByVal [var] As VB6Variant) As VB6Variant
        Select Case [var].VarType
            Case Microsoft.VisualBasic.VariantType.String
                Return StrToDbl(CType(num, VB6Variant)) / [var]

            Case Microsoft.VisualBasic.VariantType.Decimal
                Return CDec(num) / [var]

            Case Else
                Return CDbl(num) / [var]
        End Select
    End Operator

    ''' <summary>
    ''' Long is widened to Double whatever the variant's type; a Decimal variant still gets a
    ''' Decimal result through the Double overload's Decimal branch.
    ''' </summary>
    Public Shared Operator /(ByVal [var] As VB6Variant, ByVal num As Long) As VB6Variant
        Return [var] / CDbl(num)
    End Operator

    Public Shared Operator /(ByVal num As Long, ByVal [var] As VB6Variant) As VB6Variant
        Return CDbl(num) / [var]
    End Operator

    ''' <summary>
    ''' The Null dividend is returned before the zero test, so Null / 0 yields Null without an
    ''' error; otherwise a zero divisor goes to RaiseDivisionByZeroError before any type dispatch.
    ''' </summary>
    Public Shared Operator /(ByVal [var] As VB6Variant, ByVal num As Single) As VB6Variant
        If [var].IsNull Then Return [var]
        If num = 0 Then RaiseDivisionByZeroError([var], num)

        Select Case [var].VarType
            ' Empty, integral, Boolean and Single dividends are divided in Double and the quotient
            ' is narrowed to Single; Integer 7 / 2! gives CSng(3.5) = 3.5 as a Single.
            Case Microsoft.VisualBasic.VariantType.Empty, Microsoft.VisualBasic.VariantType.Short, Microsoft.VisualBasic.VariantType.Integer, Microsoft.VisualBasic.VariantType.Single, Microsoft.VisualBasic.VariantType.Boolean, Microsoft.VisualBasic.VariantType.Byte, Microsoft.VisualBasic.VariantType.Long
                Return CSng(VB6Methods.CDbl6([var].Value) / num)

            ' Double and Currency dividends keep double precision, because the Single divisor
            ' widens to Double in the division.
            Case Microsoft.VisualBasic.VariantType.Double, Microsoft.VisualBasic.VariantType.Currency
                Return CDbl([var].Value) / num

            Case Microsoft.VisualBasic.VariantType.Date
                Return VB6Methods.CDbl6([var].Value) / num

            Case Microsoft.VisualBasic.VariantType.String
                Return (StrToDbl([var].Value) / num)

            ' Decimal dividends stay Decimal, with the Single divisor converted by CDec first.
            Case Microsoft.VisualBasic.VariantType.Decimal
                Return New VB6Variant(CDec([var].Value) / CDec(num), Microsoft.VisualBasic.VariantType.Decimal)

            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return New VB6Variant()
        End Select
    End Operator

    ''' <summary>
    ''' Here the variant is the divisor, so each branch converts its value and tests it for zero; an
    ''' Empty divisor counts as zero.
    ''' </summary>
    Public Shared Operator /(ByVal num As Single, ByVal [var] As VB6Variant) As VB6Variant
        Dim retValue As Double

        Select Case [var].VarType
            ' This case has no Return, so if RaiseDivisionByZeroError returns, control leaves the
            ' Select and reaches the type-mismatch call at the end.
            Case Microsoft.VisualBasic.VariantType.Empty
                RaiseDivisionByZeroError(num, [var])

            Case Microsoft.VisualBasic.VariantType.Null
                Return [var]

            ' Single-sized divisors keep the division in Single: 3! / Short 2 gives 1.5 as a
            ' Single.
            Case Microsoft.VisualBasic.VariantType.Short, Microsoft.VisualBasic.VariantType.Single, Microsoft.VisualBasic.VariantType.Boolean, Microsoft.VisualBasic.VariantType.Byte
                Dim sngValue As Single

                sngValue = CSng([var].Value)
                If sngValue = 0 Then RaiseDivisionByZeroError(num, [var])
                Return num / sngValue

            ' Wider divisor types divide in Double, and the Single dividend widens to match.
            Case Microsoft.VisualBasic.VariantType.Integer, Microsoft.VisualBasic.VariantType.Double, Microsoft.VisualBasic.VariantType.Currency, Microsoft.VisualBasic.VariantType.Long
                retValue = CDbl([var].Value)
                If retValue = 0 Then RaiseDivisionByZeroError(num, [var])
                Return num / retValue

            ' Date divisors are converted through StrToDbl here, like strings, whereas the
            ' dividend-side Single overload uses CDbl6 for Date.
            Case Microsoft.VisualBasic.VariantType.Date, Microsoft.VisualBasic.VariantType.String
                retValue = StrToDbl([var].Value)
                If retValue = 0 Then RaiseDivisionByZeroError(num, [var])
                Return num / retValue

            ' A Decimal divisor makes the result Decimal, with the Single dividend converted by
            ' CDec.
            Case Microsoft.VisualBasic.VariantType.Decimal
                Dim d2 As Decimal

                d2 = CDec([var].Value)
                If d2 = 0 Then RaiseDivisionByZeroError(num, [var])
                Return New VB6Variant(CDec(num) / d2, Microsoft.VisualBasic.VariantType.Decimal)
        End Select

        ' Reached for any VarType that no case above handles.
        VB6Errors.TypeMismatch(Nothing)
        Return New VB6Variant()
    End Operator

    ''' <summary>
    ''' Same order as the Single-divisor overload: Null passes through, zero is rejected, then the
    ''' dividend is converted by type; the quotient is Double except for Decimal dividends.
    ''' </summary>
    Public Shared Operator /(ByVal [var] As VB6Variant, ByVal num As Double) As VB6Variant
        If [var].IsNull Then Return [var]
        If num = 0 Then RaiseDivisionByZeroError([var], num)
        Select Case [var].VarType
            ' Empty, Date and String dividends are converted with StrToDbl rather than CDbl.
            Case Microsoft.VisualBasic.VariantType.Empty, Microsoft.VisualBasic.VariantType.Date, Microsoft.VisualBasic.VariantType.String
                Return (StrToDbl([var].Value) / num)

            Case Microsoft.VisualBasic.VariantType.Short, Microsoft.VisualBasic.VariantType.Integer, Microsoft.VisualBasic.VariantType.Single, Microsoft.VisualBasic.VariantType.Double, Microsoft.VisualBasic.VariantType.Currency, Microsoft.VisualBasic.VariantType.Boolean, Microsoft.VisualBasic.VariantType.Byte, Microsoft.VisualBasic.VariantType.Long
                Return (CDbl([var].Value) / num)

            Case Microsoft.VisualBasic.VariantType.Decimal
                Return New VB6Variant(CDec([var].Value) / CDec(num), Microsoft.VisualBasic.VariantType.Decimal)

            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return New VB6Variant()
        End Select
    End Operator

    ''' <summary>
    ''' Every non-Decimal divisor is widened to Double and tested for zero, so the result is Double,
    ''' or Decimal for a Decimal divisor.
    ''' </summary>
    Public Shared Operator /(ByVal num As Double, ByVal [var] As VB6Variant) As VB6Variant
        Dim retValue As Double

        Select Case [var].VarType
            Case Microsoft.VisualBasic.VariantType.Empty
                RaiseDivisionByZeroError(num, [var])

            Case Microsoft.VisualBasic.VariantType.Null
                Return [var]

            Case Microsoft.VisualBasic.VariantType.Short, Microsoft.VisualBasic.VariantType.Integer, Microsoft.VisualBasic.VariantType.Single, Microsoft.VisualBasic.VariantType.Double, Microsoft.VisualBasic.VariantType.Currency, Microsoft.VisualBasic.VariantType.Boolean, Microsoft.VisualBasic.VariantType.Byte, Microsoft.VisualBasic.VariantType.Long
                retValue = CDbl([var].Value)
                If retValue = 0 Then RaiseDivisionByZeroError(num, [var])
                Return (num / retValue)

            Case Microsoft.VisualBasic.VariantType.Date, Microsoft.VisualBasic.VariantType.String
                retValue = StrToDbl([var].Value)
                If retValue = 0 Then RaiseDivisionByZeroError(num, [var])
                Return (num / retValue)

            Case Microsoft.VisualBasic.VariantType.Decimal
                Dim d2 As Decimal

                d2 = CDec([var].Value)
                If d2 = 0 Then RaiseDivisionByZeroError(num, [var])
                Return New VB6Variant(CDec(num) / d2, Microsoft.VisualBasic.VariantType.Decimal)
        End Select

        VB6Errors.TypeMismatch(Nothing)
        Return New VB6Variant()
    End Operator

    ''' <summary>
    ''' Null passes through and a zero divisor is rejected before dispatch; an Empty dividend
    ''' short-circuits to Decimal 0.
    ''' </summary>
    Public Shared Operator /(ByVal [var] As VB6Variant, ByVal num As Decimal) As VB6Variant
        If [var].IsNull Then Return [var]
        If num = 0 Then RaiseDivisionByZeroError([var], num)
        Select Case [var].VarType
            Case Microsoft.VisualBasic.VariantType.Empty
                Return CDec(0)

            ' For every non-Decimal dividend, TreatCurrencyAsDecimal chooses the result kind. With
            ' it off, the dividend is parsed by StrToDbl and divided in Double; with it on, both
            ' sides are Decimal. Integer 7 / 2D gives Double 3.5 with the flag off and Decimal 3.5
            ' with it on.
            Case Microsoft.VisualBasic.VariantType.Short, Microsoft.VisualBasic.VariantType.Integer, Microsoft.VisualBasic.VariantType.Single, Microsoft.VisualBasic.VariantType.Double, Microsoft.VisualBasic.VariantType.Currency, Microsoft.VisualBasic.VariantType.Date, Microsoft.VisualBasic.VariantType.String, Microsoft.VisualBasic.VariantType.Boolean, _
                Microsoft.VisualBasic.VariantType.Byte, Microsoft.VisualBasic.VariantType.Long
                If Not TreatCurrencyAsDecimal Then Return New VB6Variant(StrToDbl([var].Value) / Convert.ToDouble(num), Microsoft.VisualBasic.VariantType.Double)
                Return New VB6Variant(CDec([var].Value) / num, Microsoft.VisualBasic.VariantType.Decimal)

            Case Microsoft.VisualBasic.VariantType.Decimal
                Return New VB6Variant(CDec([var].Value) / num, Microsoft.VisualBasic.VariantType.Decimal)

            Case Else
                VB6Errors.TypeMismatch(Nothing)
                Return New VB6Variant()
        End Select
    End Operator

    ''' <summary>
    ''' Empty is a zero divisor and Null propagates. Non-Decimal divisors are tested for zero
    ''' through StrToDbl before TreatCurrencyAsDecimal picks Decimal or Double division.
    ''' </summary>
    Public Shared Operator /(ByVal num As Decimal, ByVal [var] As VB6Variant) As VB6Variant
        Select Case [var].VarType
            Case Microsoft.VisualBasic.VariantType.Empty
                RaiseDivisionByZeroError(num, [var])

            Case Microsoft.VisualBasic.VariantType.Null
                Return [var]

            Case Microsoft.VisualBasic.VariantType.Short, Microsoft.VisualBasic.VariantType.Integer, Microsoft.VisualBasic.VariantType.Single, Microsoft.VisualBasic.VariantType.Double, Microsoft.VisualBasic.VariantType.Currency, Microsoft.VisualBasic.VariantType.Date, Microsoft.VisualBasic.VariantType.String, Microsoft.VisualBasic.VariantType.Boolean, _
                Microsoft.VisualBasic.VariantType.Byte, Microsoft.VisualBasic.VariantType.Long
                If StrToDbl([var].Value) = 0 Then RaiseDivisionByZeroError(num, [var])
                If TreatCurrencyAsDecimal Then Return New VB6Variant(num / CDec([var].Value), Microsoft.VisualBasic.VariantType.Decimal)
                Return New VB6Variant(Convert.ToDouble(num) / VB6Methods.CDbl6([var].Value), Microsoft.VisualBasic.VariantType.Double)

            Case Microsoft.VisualBasic.VariantType.Decimal
                Dim d2 As Decimal

                d2 = CDec([var].Value)
                If d2 = 0 Then RaiseDivisionByZeroError(num, [var])
                Return New VB6Variant(num / d2, Microsoft.VisualBasic.VariantType.Decimal)
        End Select

        VB6Errors.TypeMismatch(Nothing)
        Return New VB6Variant()
    End Operator

    ''' <summary>
    ''' String operands are parsed with StrToDbl and take the Double overloads, whatever the
    ''' variant's type.
    ''' </summary>
    Public Shared Operator /(ByVal [var] As VB6Variant, ByVal num As String) As VB6Variant
        Return [var] / StrToDbl(num)
    End Operator

    Public Shared Operator /(ByVal num As String, ByVal [var] As VB6Variant) As VB6Variant
        Return StrToDbl(num) / [var]
    End Operator

    ''' <summary>
    ''' The Char overloads return a String: the character becomes a one-character string, the String
    ''' overload divides, and the quotient is passed to CStr. Variant 8 / "2"c divides 8 by 2 and
    ''' converts that result.
    ''' </summary>
    Public Shared Operator /(ByVal [var] As VB6Variant, ByVal str As Char) As String
        Return CStr([var] / CStr(str))
    End Operator

    Public Shared Operator /(ByVal str As Char, ByVal [var] As VB6Variant) As String
        Return CStr(CStr(str) / [var])
    End Operator

    ''' <summary>
    ''' Null on either side returns that Null, with the left checked first. The left operand is then
    ''' converted to the CLR type matching its VarType and divided by var2 through the
    ''' primitive-first overloads, which pick the result kind from var2's type.
    ''' </summary>
    Public Shared Operator /(ByVal [var] As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        ' If null, return null
        If [var].IsNull Then
            Return [var]
        ElseIf var2.IsNull Then
            Return var2
        End If

        Select Case [var].VarType
            ' An Empty dividend divides Integer 0 by var2, so an Empty or zero divisor still
            ' reaches the division-by-zero handling instead of returning 0.
            Case Microsoft.VisualBasic.VariantType.Empty
                Return 0 / var2

            Case Microsoft.VisualBasic.VariantType.Short
                Return CShort([var].Value) / var2

            Case Microsoft.VisualBasic.VariantType.Integer
                Return CInt([var].Value) / var2

            Case Microsoft.VisualBasic.VariantType.Single
                Return CSng([var].Value) / var2

            Case Microsoft.VisualBasic.VariantType.Double
                Return CDbl([var].Value) / var2

            ' Currency dividends are converted with CDbl6 before re-dispatch, like Date below.
            Case Microsoft.VisualBasic.VariantType.Currency
                Return VB6Methods.CDbl6([var].Value) / var2

            Case Microsoft.VisualBasic.VariantType.Date
                Return VB6Methods.CDbl6([var].Value) / var2

            Case Microsoft.VisualBasic.VariantType.String
                Return StrToDbl([var].Value) / var2

            ' Boolean dividends re-enter through the Boolean-first overload, so True counts as -1.
            Case Microsoft.VisualBasic.VariantType.Boolean
                Return CBool([var].Value) / var2

            ' A Decimal dividend is handled inline so that the quotient stays Decimal for every
            ' numeric divisor; an Empty or zero divisor goes to RaiseDivisionByZeroError.
            Case Microsoft.VisualBasic.VariantType.Decimal
                Select Case var2.VarType
                    Case Microsoft.VisualBasic.VariantType.Empty
                        RaiseDivisionByZeroError([var], var2)

                    Case Microsoft.VisualBasic.VariantType.Short, Microsoft.VisualBasic.VariantType.Integer, Microsoft.VisualBasic.VariantType.Single, Microsoft.VisualBasic.VariantType.Double, Microsoft.VisualBasic.VariantType.Currency, Microsoft.VisualBasic.VariantType.Boolean, Microsoft.VisualBasic.VariantType.Decimal, _
                        Microsoft.VisualBasic.VariantType.Byte, Microsoft.VisualBasic.VariantType.Long
                        Dim d2 As Decimal

                        d2 = CDec(var2.Value)
                        If d2 = 0 Then RaiseDivisionByZeroError([var], var2)
                        Return New VB6Variant(CDec([var].Value) / d2, Microsoft.VisualBasic.VariantType.Decimal)

                    ' Date and String divisors are converted with CDec6 instead of CDec.
                    Case Microsoft.VisualBasic.VariantType.Date, Microsoft.VisualBasic.VariantType.String
                        Dim d2 As Decimal

                        d2 = VB6Methods.CDec6(var2.Value)
                        If d2 = 0 Then RaiseDivisionByZeroError([var], var2)
                        Return New VB6Variant(CDec([var].Value) / d2, Microsoft.VisualBasic.VariantType.Decimal)
                End Select

            Case Microsoft.VisualBasic.VariantType.Byte
                Return CByte([var].Value) / var2

            Case Microsoft.VisualBasic.VariantType.Long
                Return CLng([var].Value) / var2
        End Select

        ' Reached for unhandled left types, and for a Decimal dividend whose divisor type the
        ' inner Select does not list, because that Select has no Case Else.
        VB6Errors.TypeMismatch(Nothing)
        Return New VB6Variant()
    End Operator

    ''' <summary>
    ''' Object operands that are not variants are parsed with StrToDbl and routed to the Double
    ''' overloads; unlike multiplication, there is no CDbl6 branch.
    ''' </summary>
    Public Shared Operator /(ByVal [var] As VB6Variant, ByVal num As Object) As VB6Variant
        Dim v As VB6Variant = Nothing
        If TryCastToVB6Variant(num, v) Then
            Return [var] / v
        Else
            Return [var] / StrToDbl(num)
        End If
    End Operator

    Public Shared Operator /(ByVal num As Object, ByVal [var] As VB6Variant) As VB6Variant
        Dim v As VB6Variant = Nothing
        If TryCastToVB6Variant(num, v) Then
            Return v / [var]
        Else
            Return StrToDbl(num) / [var]
        End If
    End Operator

    ''' <summary>
    ''' Every integer-division path ends in the two Integer overloads. Boolean goes to Short with
    ''' True = -1, and Short, Byte, Long, Single, Double, Decimal and String convert to Integer.
    ''' </summary>
    Public Shared Operator \(ByVal [var] As VB6Variant, ByVal num As Boolean) As VB6Variant
        Return [var] \ CShort(num)
    End Operator

    Public Shared Operator \(ByVal num As Boolean, ByVal [var] As VB6Variant) As VB6Variant
        Return CShort(num) \ [var]
    End Operator

    Public Shared Operator \(ByVal [var] As VB6Variant, ByVal num As Byte) As VB6Variant
        Return [var] \ CInt(num)
    End Operator

    Public Shared Operator \(ByVal num As Byte, ByVal [var] As VB6Variant) As VB6Variant
        Return CInt(num) \ [var]
    End Operator

    Public Shared Operator \(ByVal [var] As VB6Variant, ByVal num As Short) As VB6Variant
        Return [var] \ CInt(num)
    End Operator

    Public Shared Operator \(ByVal num As Short, ByVal [var] As VB6Variant) As VB6Variant
        Return CInt(num) \ [var]
    End Operator

    ''' <summary>
    ''' The variant is converted with StrToDbl and rounded by CInt, which rounds halves to even,
    ''' before the \ division. Variant 7.5 \ 2 computes CInt(7.5) = 8, then 8 \ 2 = 4. A zero
    ''' divisor reaches the CLR integer division, which throws DivideByZeroException.
    ''' </summary>
    Public Shared Operator \(ByVal [var] As VB6Variant, ByVal num As Integer) As VB6Variant
        If [var].IsNull Then Return [var]
        Return CInt(StrToDbl([var])) \ num
    End Operator

    ''' <summary>
    ''' Null propagates. A divisor that rounds to 0, meaning any value from -0.5 to 0.5 inclusive,
    ''' raises VB error 11 (Division by zero) before the integer division.
    ''' </summary>
    Public Shared Operator \(ByVal num As Integer, ByVal [var] As VB6Variant) As VB6Variant
        Dim retValue As Integer

        If [var].IsNull Then Return [var]
        retValue = CInt(StrToDbl([var]))
        If retValue = 0 Then
            Err.Raise(11)
            Return num \ retValue
        Else
            Return num \ retValue
        End If
    End Operator

    ''' <summary>
    ''' Long values are narrowed with CInt, so a Long outside the Integer range throws
    ''' OverflowException before any division.
    ''' </summary>
    Public Shared Operator \(ByVal [var] As VB6Variant, ByVal num As Long) As VB6Variant
        Return [var] \ CInt(num)
    End Operator

    Public Shared Operator \(ByVal num As Long, ByVal [var] As VB6Variant) As VB6Variant
        Return CInt(num) \ [var]
    End Operator

    ''' <summary>
    ''' Single and Double operands are rounded to Integer with banker's rounding, so 9 \ 2.5 becomes
    ''' 9 \ 2 = 4.
    ''' </summary>
    Public Shared Operator \(ByVal [var] As VB6Variant, ByVal num As Single) As VB6Variant
        Return [var] \ CInt(num)
    End Operator

    Public Shared Operator \(ByVal num As Single, ByVal [var] As VB6Variant) As VB6Variant
        Return CInt(num) \ [var]
    End Operator

    Public Shared Operator \(ByVal [var] As VB6Variant, ByVal num As Double) As VB6Variant
        Return [var] \ CInt(num)
    End Operator

    Public Shared Operator \(ByVal num As Double, ByVal [var] As VB6Variant) As VB6Variant
        Return CInt(num) \ [var]
    End Operator

    ''' <summary>
    ''' Convert.ToInt32 also rounds a Decimal half to even, so 3.5D becomes 4 and 2.5D becomes 2.
    ''' </summary>
    Public Shared Operator \(ByVal [var] As VB6Variant, ByVal num As Decimal) As VB6Variant
        Return [var] \ Convert.ToInt32(num)
    End Operator

    Public Shared Operator \(ByVal num As Decimal, ByVal [var] As VB6Variant) As VB6Variant
        Return Convert.ToInt32(num) \ [var]
    End Operator

    ''' <summary>
    ''' Strings are parsed with StrToDbl and rounded by CInt before the integer division.
    ''' </summary>
    Public Shared Operator \(ByVal [var] As VB6Variant, ByVal num As String) As VB6Variant
        Return [var] \ CInt(StrToDbl(num))
    End Operator

    Public Shared Operator \(ByVal num As String, ByVal [var] As VB6Variant) As VB6Variant
        Return CInt(StrToDbl(num)) \ [var]
    End Operator

    ''' <summary>
    ''' The Char forms of integer division go through the String overloads and return the quotient
    ''' converted with CStr.
    ''' </summary>
    Public Shared Operator \(ByVal [var] As VB6Variant, ByVal str As Char) As String
        Return CStr([var] \ CStr(str))
    End Operator

    Public Shared Operator \(ByVal str As Char, ByVal [var] As VB6Variant) As String
        Return CStr(CStr(str) \ [var])
    End Operator
End Structure
