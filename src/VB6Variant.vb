' Gives a tagged value (Value plus a VariantType) the VB6 Variant rules for unary minus, truth
' tests, Not, & concatenation and +. Each operator switches on VarType, converts Value with the
' matching VB conversion and returns a plain result that the structure's conversions wrap back
' into a VB6Variant. Null comes back unchanged from negation, Not and the numeric, Date and String
' additions. Empty acts as zero or as an empty string. Unsupported types go to
' VB6Errors.TypeMismatch. Reversed-operand + overloads for Boolean, numeric and Date operands
' delegate to the variant-first form, so each rule is written once.
Partial Public Structure VB6Variant
    Implements IEnumerable, IConvertible


    ''' <summary>
    ''' Forces VB6Variant to treat currency results as the Decimal variant type.
    ''' </summary>
    Public Shared TreatCurrencyAsDecimal As Boolean

    ''' <summary>
    ''' Raw payload, read together with Type by the operators below, which convert it with CShort,
    ''' CDec, CDate and so on according to the tag.
    ''' </summary>
    Public ReadOnly Value As Object
    ''' <summary>
    ''' Tag that says how Value is to be read; it can differ from Value's runtime type, as Nothing
    ''' shows by carrying VariantType.Object with a null Value.
    ''' </summary>
    Friend ReadOnly [Type] As VariantType

    ''' <summary>
    ''' Empty wraps a fixed marker string rather than Nothing, which keeps it apart from the Nothing
    ''' instance below.
    ''' </summary>
    Public Shared ReadOnly Empty As VB6Variant = New VB6Variant("(Empty Value)" & vbVerticalTab & vbFormFeed)
    ''' <summary>
    ''' CObj makes the DBNull go through the Object constructor, so the tag is worked out there
    ''' rather than given.
    ''' </summary>
    Public Shared ReadOnly Null As VB6Variant = New VB6Variant(CObj(DBNull.Value))
    ''' <summary>
    ''' The tag is passed explicitly because a null Value carries no runtime type to infer one from.
    ''' </summary>
    Public Shared ReadOnly [Nothing] As VB6Variant = New VB6Variant(CObj(Nothing), VariantType.Object)

#Region "VB6 Operators"

    'Unary Minus ////////////////////////////////////////////////////
    Public Overloads Shared Operator -(ByVal var As VB6Variant) As VB6Variant
        ' Empty negates to a Short zero and Null stays Null; Boolean is read as a Short, so True
        ' (-1) negates to 1.
        Select Case var.VarType
            Case VariantType.Empty : Return 0S
            Case VariantType.Null : Return var
            Case VariantType.Boolean, VariantType.Short : Return -CShort(var.Value)
            Case VariantType.Byte : Return -CByte(var.Value)
            Case VariantType.Integer : Return -CInt(var.Value)
            Case VariantType.Long : Return -CLng(var.Value)
            Case VariantType.Single : Return -CSng(var.Value)
            Case VariantType.Double : Return -CDbl6(var.Value)

            Case VariantType.Currency, VariantType.Decimal : Return -CDec(var.Value)
            ' A Date becomes its serial number as a Double, so the result is a negative Double,
            ' not a Date.
            Case VariantType.Date : Return -DateToDouble6(var.Value)
            ' Strings are parsed to Double before negation, so "2.5" gives -2.5 and non-numeric
            ' text fails inside StrToDbl.
            Case VariantType.String : Return -StrToDbl(var.Value)
            Case Else : VB6Errors.TypeMismatch()
        End Select

    End Operator

    'True and False Operators ////////////////////////////////////////////////////
    Public Overloads Shared Operator IsTrue(ByVal var As VB6Variant) As Boolean
        ' Null and Empty count as False without any parsing.
        If var.VarType = VariantType.Null OrElse var.VarType = VariantType.Empty Then
            Return False
        End If
        ' The text form is tried first as a Boolean word ("True"/"False", any case), then as a
        ' number in the current culture where any non-zero value is True. For example "0.0" gives
        ' False, "-1" gives True, and "abc" reaches the type mismatch.
        Dim str As String = var.GetStringValue()
        Dim bool As Boolean = False
        If Boolean.TryParse(str, bool) Then Return bool
        Dim db As Double = 0
        If Double.TryParse(str, db) Then
            Return Not db = 0
        End If
        VB6Errors.TypeMismatch()
    End Operator
    Public Overloads Shared Operator IsFalse(ByVal var As VB6Variant) As Boolean
        ' Compares against zero with the structure's <> operator and inverts, so IsFalse does not
        ' reuse the parsing in IsTrue.
        Return Not CBool(var <> 0)
    End Operator
    'Not ////////////////////////////////////////////////////
    Public Overloads Shared Operator Not(ByVal var As VB6Variant) As VB6Variant
        Select Case var.VarType
            ' Empty acts as Integer 0, whose complement is -1.
            Case VariantType.Empty : Return -1
            Case VariantType.Null : Return var
            ' The complement is taken on 32 bits, for example Not 5 gives -6.
            Case VariantType.Integer : Return Not CInt(var.Value)
            Case VariantType.Single, VariantType.Double, VariantType.Currency, VariantType.Decimal
                ' Floating and decimal values are first turned into an Int32 by ToInt32, and the
                ' complement is taken on that.
                Return Not var.ToInt32()
            ' Text is parsed to Double and then rounded by CInt, which rounds halves to even:
            ' "2.5" gives 2 and then -3.
            Case VariantType.String : Return Not CInt(StrToDbl(var.Value))
            ' Boolean gets a logical Not, so True gives False rather than a number.
            Case VariantType.Boolean : Return Not CBool(var.Value)
            ' The complement stays inside the byte range: 5 gives 250, 0 gives 255.
            Case VariantType.Byte : Return CByte(&HFF - CByte(var.Value))
            ' Long is complemented on 64 bits.
            Case VariantType.Long : Return Not CLng(var.Value)
            Case Else : Return Not CInt(var.Value)
        End Select
    End Operator
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' /*** Concatenation 'var & str' ***/
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Overloads Shared Operator &(ByVal var As VB6Variant, ByVal str As String) As String
        ' A null string is normalised first so the concatenation below never works on Nothing.
        str = FixNullString(str)
        Select Case var.VarType
            ' Empty and Null add nothing to the text, so Null & "a" gives "a", not Null.
            Case VariantType.Empty, VariantType.Null : Return str
            Case Else : Return var.ToString() & str
        End Select
    End Operator

    ' /*** Concatenation 'str & var' ***/

    Public Overloads Shared Operator &(ByVal str As String, ByVal var As VB6Variant) As String
        str = FixNullString(str)
        Select Case var.VarType
            Case VariantType.Empty, VariantType.Null : Return str
            Case Else : Return str & var.ToString()
        End Select
    End Operator

    ' /*** Concatenation 'var & char' ***/

    Public Overloads Shared Operator &(ByVal var As VB6Variant, ByVal str As Char) As String
        Return var & CStr(str)
    End Operator

    ' /*** Concatenation 'char & var' ***/

    Public Overloads Shared Operator &(ByVal str As Char, ByVal var As VB6Variant) As String
        Return CStr(str) & var
    End Operator

    ' /*** Concatenation 'var & num' ***/

    Public Overloads Shared Operator &(ByVal var As VB6Variant, ByVal num As Object) As String
        ' Values the helper can turn into a VB6Variant take the variant & variant path, and
        ' everything else is concatenated as the text FixNullString gives for it.
        Dim varNum As New VB6Variant()
        If TryCastToVB6Variant(num, varNum) Then
            Return CStr(var & varNum)
        Else
            Return var & FixNullString(num)
        End If
    End Operator

    ' /*** Concatenation 'num & var' ***/

    Public Overloads Shared Operator &(ByVal num As Object, ByVal var As VB6Variant) As String
        ' Mirror of the operator above with the operands swapped; order is kept so the object's
        ' text comes first.
        Dim varNum As New VB6Variant()
        If TryCastToVB6Variant(num, varNum) Then
            Return CStr(varNum & var)
        Else
            Return FixNullString(num) & var
        End If
    End Operator


    ' /*** Concatenation 'var & var' ***/

    Public Overloads Shared Operator &(ByVal var As VB6Variant, ByVal var2 As VB6Variant) As VB6Variant
        ' Only two Nulls give Null. A single Null or Empty side contributes nothing, so Null & 5
        ' gives "5" and Empty & Null gives "".
        If var.VarType = VariantType.Null AndAlso var2.VarType = VariantType.Null Then
            Return var
        ElseIf var.VarType = VariantType.Empty OrElse var.VarType = VariantType.Null Then
            ' Goes through the string & variant operator, which yields "" when var2 is also Empty
            ' or Null.
            Return "" & var2
        ElseIf var2.VarType <> VariantType.Empty AndAlso var2.VarType <> VariantType.Null Then
            Return var.ToString() & var2.ToString()
        Else
            ' Reached when var2 is Empty or Null, so only var's text remains.
            Return var & ""
        End If
    End Operator
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' /*** Addition group ***/
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal num As Boolean) As VB6Variant
        ' A Boolean is added as a Short, True being -1, so Integer 3 + True gives 2.
        Return var + CShort(num)
    End Operator
    Public Overloads Shared Operator +(ByVal num As Boolean, ByVal var As VB6Variant) As VB6Variant
        ' Addition is treated as commutative, so the reversed form reuses the variant-first rules.
        Return var + num
    End Operator

    Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal num As Byte) As VB6Variant
        Select Case var.VarType
            ' Empty acts as zero, so the result is the number itself with its own type.
            Case VariantType.Empty : Return num
            Case VariantType.Null : Return var
            Case VariantType.Short, VariantType.Boolean : Return CShort(var.Value) + num
            Case VariantType.Integer : Return CInt(var.Value) + num
            Case VariantType.Single : Return CSng(var.Value) + num
            Case VariantType.Double : Return CDbl(var.Value) + num
            Case VariantType.Currency, VariantType.Decimal
                ' Currency and Decimal keep the left operand's tag instead of falling back to the
                ' default for a Decimal result.
                Return New VB6Variant(CDec(var.Value) + num, var.VarType)
            ' A number added to a Date counts as days, so Date + 1 is the next day at the same
            ' time.
            Case VariantType.Date : Return CDate(var.Value).AddDays(CDbl(num))
            Case VariantType.String : Return StrToDbl(var.Value) + num
            ' Byte plus Byte stays Byte arithmetic, so the sum must lie in 0 to 255.
            Case VariantType.Byte : Return CByte(var.Value) + num
            Case VariantType.Long : Return CLng(var.Value) + num
            Case Else : VB6Errors.TypeMismatch()
        End Select
    End Operator
    Public Overloads Shared Operator +(ByVal num As Byte, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator
    Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal num As Short) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty : Return num
            Case VariantType.Null : Return var

            Case VariantType.Short, VariantType.Boolean : Return CShort(var.Value) + num
            Case VariantType.Integer : Return CInt(var.Value) + num
            Case VariantType.Single : Return CSng(var.Value) + num
            Case VariantType.Double : Return CDbl(var.Value) + num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) + num, var.VarType)
            Case VariantType.Date : Return CDate(var.Value).AddDays(CDbl(num))
            Case VariantType.String : Return StrToDbl(var.Value) + num

            Case VariantType.Byte : Return CByte(var.Value) + num
            Case VariantType.Long : Return CLng(var.Value) + num
            Case Else : VB6Errors.TypeMismatch()
        End Select
    End Operator
    Public Overloads Shared Operator +(ByVal num As Short, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator

    Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal num As Integer) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty : Return num
            Case VariantType.Null : Return var
            Case VariantType.Short, VariantType.Boolean : Return CShort(var.Value) + num
            Case VariantType.Integer : Return CInt(var.Value) + num
            Case VariantType.Single : Return CSng(var.Value) + num
            Case VariantType.Double : Return CDbl(var.Value) + num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) + num, var.VarType)
            Case VariantType.Date : Return CDate(var.Value).AddDays(CDbl(num))
            Case VariantType.String : Return StrToDbl(var.Value) + num

            Case VariantType.Byte : Return CByte(var.Value) + num
            Case VariantType.Long : Return CLng(var.Value) + num
            Case Else : VB6Errors.TypeMismatch()
        End Select
    End Operator
    Public Overloads Shared Operator +(ByVal num As Integer, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator
    Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal num As Long) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty : Return num
            Case VariantType.Null : Return var
            Case VariantType.Short, VariantType.Boolean : Return CShort(var.Value) + num
            Case VariantType.Integer : Return CInt(var.Value) + num
            Case VariantType.Single : Return CSng(var.Value) + num
            Case VariantType.Double : Return CDbl(var.Value) + num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) + num, var.VarType)
            Case VariantType.Date : Return CDate(var.Value).AddDays(CDbl(num))
            Case VariantType.String : Return StrToDbl(var.Value) + num

            ' The Byte is widened to Long first, so the sum is done in 64 bits.
            Case VariantType.Byte : Return CLng(CByte(var.Value)) + num
            Case VariantType.Long : Return CLng(var.Value) + num
            Case Else : VB6Errors.TypeMismatch()
        End Select
    End Operator
    Public Overloads Shared Operator +(ByVal num As Long, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator
    Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal num As Single) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty : Return num
            Case VariantType.Null : Return var
            Case VariantType.Short, VariantType.Boolean : Return CShort(var.Value) + num
            Case VariantType.Integer : Return CInt(var.Value) + num
            Case VariantType.Single : Return CSng(var.Value) + num
            Case VariantType.Double : Return CDbl(var.Value) + num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) + num, var.VarType)
            Case VariantType.Date : Return CDate(var.Value).AddDays(CDbl(num))
            Case VariantType.String : Return StrToDbl(var.Value) + num

            Case VariantType.Byte : Return CByte(var.Value) + num
            Case VariantType.Long : Return CLng(var.Value) + num
            Case Else : VB6Errors.TypeMismatch()
        End Select
    End Operator
    Public Overloads Shared Operator +(ByVal num As Single, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator
    Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal num As Double) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty : Return num
            Case VariantType.Null : Return var
            Case VariantType.Short, VariantType.Boolean : Return CShort(var.Value) + num
            Case VariantType.Integer : Return CInt(var.Value) + num
            Case VariantType.Single : Return CSng(var.Value) + num
            Case VariantType.Double : Return CDbl(var.Value) + num
            Case VariantType.Currency, VariantType.Decimal
                Return New VB6Variant(CDec(var.Value) + num, var.VarType)
            ' Fractional days carry through, so adding 0.5 moves the Date forward twelve hours.
            Case VariantType.Date : Return CDate(var.Value).AddDays(num)
            Case VariantType.String : Return StrToDbl(var.Value) + num

            Case VariantType.Byte : Return CByte(var.Value) + num
            Case VariantType.Long : Return CLng(var.Value) + num
            Case Else : VB6Errors.TypeMismatch()
        End Select
    End Operator
    Public Overloads Shared Operator +(ByVal num As Double, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator
    Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal num As Decimal) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty : Return num
            Case VariantType.Null : Return var
            Case VariantType.Short, VariantType.Integer, _
                VariantType.Single, VariantType.Double, _
                VariantType.Currency, VariantType.String, VariantType.Boolean, VariantType.Byte, VariantType.Long
                ' Every numeric, Boolean and String operand is turned into a Decimal, and the
                ' result takes the tag CurrencyVariantType gives, not Decimal. Only a Decimal
                ' operand keeps VariantType.Decimal, as in the next cases.
                Return New VB6Variant(CDec(var.Value) + num, CurrencyVariantType)
            ' A Date is turned into its serial number via CDbl6, so the sum is a plain Decimal,
            ' not a Date.
            Case VariantType.Date : Return New Decimal(CDbl6(var.Value)) + num
            Case VariantType.Decimal : Return New VB6Variant(CDec(var.Value) + num, VariantType.Decimal)
            Case Else : VB6Errors.TypeMismatch()
        End Select
    End Operator
    Public Overloads Shared Operator +(ByVal num As Decimal, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator
    Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal num As Date) As VB6Variant
        Select Case var.VarType
            Case VariantType.Empty : Return num
            Case VariantType.Null : Return var
            ' Whatever the left side holds is used as a day count added to the Date operand, and
            ' the result is a Date.
            Case VariantType.Short, VariantType.Boolean : Return num.AddDays(CShort(var.Value))
            Case VariantType.Integer : Return num.AddDays(CInt(var.Value))
            Case VariantType.Single : Return num.AddDays(CSng(var.Value))
            Case VariantType.Double : Return num.AddDays(CDbl6(var.Value))
            Case VariantType.Currency, VariantType.Decimal : Return num.AddDays(CDec(var.Value))
            ' Adding two Dates treats the second as a day count, its serial number from
            ' DateToDouble6 being added to the first.
            Case VariantType.Date : Return CDate(var.Value).AddDays(DateToDouble6(num))
            Case VariantType.String : Return num.AddDays(StrToDbl(var.Value))
            Case VariantType.Byte : Return num.AddDays(CByte(var.Value))
            Case VariantType.Long : Return num.AddDays(CLng(var.Value))
            Case Else : VB6Errors.TypeMismatch()
        End Select
    End Operator
    Public Overloads Shared Operator +(ByVal num As Date, ByVal var As VB6Variant) As VB6Variant
        Return var + num
    End Operator
    Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal str As String) As VB6Variant
        str = FixNullString(str)
        Select Case var.VarType
            ' Empty plus text gives the text unchanged, while Null stays Null.
            Case VariantType.Empty : Return str
            Case VariantType.Null : Return var
            Case VariantType.Currency, VariantType.Decimal
                ' The text is read with CDec6, and the result keeps the Currency or Decimal tag of
                ' the left operand.
                Return New VB6Variant(CDec(var.Value) + CDec6(str), var.VarType)

            Case VariantType.Date
                If IsNumeric6(str) Then
                    ' A numeric string is added as a day count, read by CDbl in the current
                    ' culture. Non-numeric text leaves the Select and ends at the type mismatch
                    ' below.
                    Return CDate(var.Value).AddDays(CDbl(str))
                End If
            ' Only text operands concatenate, so String "2" + "3" gives "23".
            Case VariantType.Char, VariantType.String : Return CStr(var.Value) + str
            Case Else
                ' Other types add numerically when the text is numeric, giving a Double: Integer 2
                ' + "3" gives 5.
                If IsNumeric6(str) Then
                    Return CDbl(var.Value) + CDbl(str)
                End If
        End Select
        ' Reached by any Date or other-type case whose text is not numeric.
        VB6Errors.TypeMismatch()

    End Operator
    Public Overloads Shared Operator +(ByVal str As String, ByVal var As VB6Variant) As VB6Variant
        str = FixNullString(str)
        ' Text on both sides concatenates in the written order. Any other type is handed to the
        ' variant-first operator, so "3" + Integer 2 gives 5 and "x" + Empty gives "x".
        If var.VarType = VariantType.String OrElse var.VarType = VariantType.Char Then
            Return str + CStr(var.Value)
        Else
            Return var + str
        End If

    End Operator

    Public Overloads Shared Operator +(ByVal var As VB6Variant, ByVal str As Char) As String
        ' Always concatenates, so Integer 2 + "3"c gives "23", with no numeric addition.
        Return CStr(var) + CStr(str)
    End Operator

    Public Overloads Shared Operator +(ByVal str As Char, ByVal var As VB6Variant) As String
        ' The Char becomes a String and goes through the string + variant operator, so it can add
        ' numerically: "3"c + Integer 2 gives 5, returned as the text "5".
        Return CStr(CStr(str) + var)
    End Operator
#End Region

End Structure
