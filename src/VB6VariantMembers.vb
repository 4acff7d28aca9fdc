' Provides the VB6-style comparison, type classification and conversion members of the VB6Variant
' structure. The CompareTo overloads dispatch on VarType and bring both sides into one
' representation: Single, Double, Decimal, Date or String. They return the sign of the .NET
' comparison wrapped in a variant, and a Null variant comes back unchanged so Null spreads through
' expressions. The variant overload picks a typed overload from the other operand's VarType. The
' Object overload first tries to unwrap a variant, and otherwise sends the value into the String
' or Double overload. GetStringValue and GetNumericValue resolve object default members and raise
' VB6 errors for Null, arrays and user types, and the remaining helpers map .NET types to
' VariantType codes and report names and states.
Option Explicit On

Partial Public Structure VB6Variant
    Implements IConvertible
    Implements IEnumerable

#Region "CompareTo"
    ''' <summary>
    '''   Compares this variant to a Single value for pseudo-equality. Returns 0 if equal,
    '''   1 if the value is greater and -1 if the value is less.
    ''' </summary>
    Public Function CompareTo(num As Single) As VB6Variant
        ' Empty compares as 0, so an Empty variant against 2.5 gives -1; Null returns Me, so the
        ' result of comparing with Null is itself Null.
        Select Case VarType
            Case VariantType.Empty
                Return 0F.CompareTo(num)
            Case VariantType.Null
                Return Me
            Case VariantType.Single
                Return CSng(Value).CompareTo(num)
            Case VariantType.Double, VariantType.Date
                Dim x = VB6Methods.CDbl6(Value)
                ' A Double outside the Single range, such as 1E+300, cannot become a finite
                ' Single, so it is compared as Double; in range both sides are narrowed to Single,
                ' so a Double that rounds to the given Single compares equal.
                If Not CanConvertToSingle(x) Then
                    Return x.CompareTo(CDbl(num))
                End If
                Return CSng(x).CompareTo(num)
            Case VariantType.Decimal, VariantType.Currency
                ' Decimal and Currency are widened to Double here rather than converting the
                ' Single to Decimal.
                Return CDbl(Value).CompareTo(CDbl(num))
            Case VariantType.String
                ' Only a non-empty string is compared by content: numeric text such as "3.5"
                ' compares numerically, and other text compares with the number's ToString text
                ' through String.CompareTo.
                If Value IsNot Nothing AndAlso
                  Value.ToString.Length <> 0 Then
                    If IsNumeric Then
                        Return VB6Methods.CDbl6(Value).CompareTo(CDbl(num))
                    End If
                    Return Value.ToString.CompareTo(num.ToString)
                End If
                ' A Nothing or zero-length string ranks above any number, so the result is 1.
                Return 1
            Case VariantType.Object
                ' Object variants compare through their default member, which GetNumericValue
                ' resolves to a Double.
                Return VB6Methods.CDbl6(GetNumericValue()).CompareTo(CDbl(num))
            Case Else
                ' Remaining kinds, such as Boolean, Byte and the integer types, are converted with
                ' CDbl6.
                Return VB6Methods.CDbl6(Value).CompareTo(CDbl(num))
        End Select
    End Function

    ''' <summary>
    '''   Compares this variant to a Double value for pseudo-equality. Returns 0 if equal,
    '''   1 if the value is greater and -1 if the value is less.
    ''' </summary>
    Public Function CompareTo(num As Double) As VB6Variant
        Select Case VarType
            Case VariantType.Empty
                Return 0.0#.CompareTo(num)
            Case VariantType.Null
                Return Me
            Case VariantType.Single
                ' If num does not fit in a Single, the stored Single is widened instead; otherwise
                ' num is narrowed so both sides have Single precision, which makes a stored Single
                ' 0.1 equal to the Double 0.1.
                If Not CanConvertToSingle(num) Then
                    Return CDbl(Value).CompareTo(num)
                End If
                Return CSng(Value).CompareTo(CSng(num))
            Case VariantType.Double
                Return CDbl(Value).CompareTo(num)
            Case VariantType.Decimal, VariantType.Currency
                ' Decimal comparison is used only while num lies inside the Decimal range; a value
                ' such as 1E+30 falls back to Double comparison.
                If Not CanConvertToDecimal(num) Then
                    Return CDbl(Value).CompareTo(num)
                End If
                Return CDec(Value).CompareTo(New Decimal(num))
            Case VariantType.Date
                ' A Date compares by the Double that CDbl6 produces from it.
                Dim x = VB6Methods.CDbl6(Value)
                Return x.CompareTo(num)
            Case VariantType.String
                If Value IsNot Nothing AndAlso
                  Value.ToString.Length <> 0 Then
                    If IsNumeric Then
                        Return VB6Methods.CDbl6(Value).CompareTo(num)
                    End If
                    Return Value.ToString.CompareTo(num.ToString)
                End If
                Return 1
            Case VariantType.Object
                Return VB6Methods.CDbl6(GetNumericValue()).CompareTo(num)
            Case Else
                Return VB6Methods.CDbl6(Value).CompareTo(num)
        End Select
    End Function

    ''' <summary>
    '''   Compares this variant to a Decimal value for pseudo-equality. Returns 0 if equal,
    '''   1 if the value is greater and -1 if the value is less.
    ''' </summary>
    Public Function CompareTo(num As Decimal) As VB6Variant
        Select Case VarType
            Case VariantType.Empty
                Return 0D.CompareTo(num)
            Case VariantType.Null
                Return Me
            Case VariantType.Single
                ' Single is compared by widening both sides to Double.
                Return CDbl(Value).CompareTo(CDbl(num))
            Case VariantType.Double, VariantType.Date
                Dim x = VB6Methods.CDbl6(Value)
                ' A Double beyond the Decimal range cannot be built as a Decimal, so the
                ' comparison stays in Double.
                If Not CanConvertToDecimal(x) Then
                    Return x.CompareTo(CDbl(num))
                End If
                Return New Decimal(x).CompareTo(num)
            Case VariantType.String
                If Value IsNot Nothing AndAlso
                  Value.ToString.Length <> 0 Then
                    If IsNumeric Then
                        ' Numeric text is converted with CDec here, so it keeps Decimal precision,
                        ' unlike the Single and Double overloads which use CDbl6.
                        Return CDec(Value).CompareTo(num)
                    End If
                    Return Value.ToString.CompareTo(num.ToString)
                End If
                Return 1
            Case VariantType.Object
                ' GetNumericValue yields a Double, so the object's default member passes through
                ' Double before it becomes a Decimal.
                Return New Decimal(GetNumericValue()).CompareTo(num)
            Case Else
                Return CDec(Value).CompareTo(num)
        End Select
    End Function

    ''' <summary>
    '''   Compares this variant to a DateTime value for pseudo-equality. Returns 0 if equal,
    '''   1 if the value is greater and -1 if the value is less.
    ''' </summary>
    Public Function CompareTo(num As Date) As VB6Variant
        Select Case VarType
            Case VariantType.Empty
                ' Empty is converted to Date with CType and compared directly against num.
                Return CType(Me, Date).CompareTo(num)
            Case VariantType.Null
                Return Me
            Case VariantType.String
                If Value IsNot Nothing AndAlso
                  Value.ToString().Length <> 0 Then
                    ' Numeric text compares as a number against the date's Double value, text that
                    ' IsDate6 accepts compares as a Date, and other text falls back to string
                    ' comparison.
                    If IsNumeric Then
                        Return VB6Methods.CDbl6(Value).CompareTo(VB6Methods.CDbl6(num))
                    ElseIf VB6Methods.IsDate6(Value) Then
                        Return VB6Methods.CDate6(Value).CompareTo(num)
                    End If
                    Return Value.ToString().CompareTo(num.ToString())
                End If
                Return 1
            Case VariantType.Object
                Return VB6Methods.CDbl6(GetNumericValue()).CompareTo(VB6Methods.CDbl6(num))
            Case Else
                ' Other kinds, a stored Date included, compare as Doubles against the Double form
                ' of num.
                Return VB6Methods.CDbl6(Value).CompareTo(VB6Methods.CDbl6(num))
        End Select
    End Function

    ''' <summary>
    '''   Compares this variant to a String value for pseudo-equality. Returns 0 if equal,
    '''   1 if the value is greater and -1 if the value is less.
    ''' </summary>
    Public Function CompareTo(num As String) As VB6Variant
        Select Case VarType
            Case VariantType.Empty
                ' Empty acts as the zero-length string, so Empty against "a" gives -1, and against
                ' Nothing gives 1 because String.CompareTo ranks Nothing below any string.
                Return "".CompareTo(num)
            Case VariantType.Null
                Return Me
            Case VariantType.String
                Return GetStringValue.CompareTo(num)
            Case Else
                ' Non-string kinds, numbers included, compare as the text from GetStringValue, so
                ' the number 10 against "9" compares as text and gives -1.
                Return GetStringValue.CompareTo(num)
        End Select
    End Function

    ''' <summary>
    '''   Compares this variant to a Char value for pseudo-equality. Returns 0 if equal,
    '''   1 if the value is greater and -1 if the value is less.
    ''' </summary>
    Public Function CompareTo(num As Char) As VB6Variant
        ' The Char is turned into a one-character string and compared as text.
        Return CompareTo(CStr(num))
    End Function

    ''' <summary>
    '''   Compares this variant to another variant for pseudo-equality following VB6 rules
    '''   for different data type combinations. Returns 0 if equal, 1 if this variant
    '''   is greater and -1 if this variant is less.
    ''' </summary>
    Public Function CompareTo(var As VB6Variant) As VB6Variant
        ' Null on either side decides the result, and this side is checked first, so Null against
        ' Null returns this variant.
        If IsNull Then
            Return Me
        ElseIf var.IsNull Then
            Return var
        ElseIf VarType = VariantType.Object AndAlso var.VarType <> VariantType.Object Then
            ' If this variant is an object and the other one is a value, the object
            ' must be inverted so VB6 can apply the default property. For example:
            '   "Foo" = a.DefaultProperty  --> "Foo" = a
            Return -var.CompareTo(Me)
        End If

        ' The other operand's type chooses which typed overload receives its value, and that
        ' overload then handles this variant's own type.
        Select Case var.VarType

            ' Empty against Empty is equal; otherwise a String or Char is compared with the
            ' zero-length string and anything else with 0.0.
            Case VariantType.Empty
                ' If comaparing to Empty then compare this value to the default value
                ' for the variant type, or to nothing if it's already Empty.
                If Not IsEmpty Then
                    If VarType = VariantType.String OrElse VarType = VariantType.Char Then
                        Return CompareTo("")
                    Else
                        Return CompareTo(0.0#)
                    End If
                End If
                Return 0

            Case VariantType.Boolean, VariantType.Byte, VariantType.Integer,
              VariantType.Long, VariantType.Short, VariantType.Double
                ' Boolean and the integer kinds go through CDbl6 into the Double overload, while
                ' Single keeps its own overload so the Single precision rules apply.
                Return CompareTo(VB6Methods.CDbl6(var.Value))

            Case VariantType.Single
                Return CompareTo(CSng(var.Value))

            Case VariantType.Decimal, VariantType.Currency
                Return CompareTo(CDec(var.Value))

            Case VariantType.Date
                Return CompareTo(CDate(var.Value))

            Case VariantType.String, VariantType.Char
                Return CompareTo(VB6Methods.CStr6(var.Value))

            ' When the other operand is an object, this variant's type decides how the object is
            ' reduced to a comparable value.
            Case VariantType.Object
                Select Case VarType

                    Case VariantType.Empty
                        ' Empty equals an object whose default member is Nothing, zero-length or
                        ' numeric zero; a non-object default member makes Empty the smaller side,
                        ' -1; an object default member falls through to the type-mismatch error.
                        Dim defMember = VB6SpecialMethods.GetDefaultMember6(var.Value)
                        If VB6VariantMethods.IsEmpty6(var) OrElse
                          defMember Is Nothing OrElse
                          "".Equals(defMember) OrElse
                          (VB6Methods.IsNumeric6(defMember) AndAlso VB6Methods.CDbl6(defMember) = 0.0#) Then
                            Return 0 ' Equal when both are empty or values are empty/zero
                        End If
                        If Not VB6VariantMethods.IsObject6(defMember) Then
                            Return -1
                        End If

                    Case VariantType.Boolean, VariantType.Byte, VariantType.Short,
                      VariantType.Integer, VariantType.Long, VariantType.Double, VariantType.Date
                        Return Me.CompareTo(VB6Methods.CDbl6(var.GetNumericValue()))

                    Case VariantType.Single
                        Return Me.CompareTo(CSng(var.GetNumericValue()))

                    Case VariantType.Decimal, VariantType.Currency
                        ' GetNumericValue returns a Double, so this call resolves to the Double
                        ' overload, not the Decimal one.
                        Return Me.CompareTo(var.GetNumericValue())

                    Case VariantType.String, VariantType.Char
                        Return Me.CompareTo(VB6Methods.CStr6(var.GetStringValue()))

                    Case VariantType.Object
                        ' Two objects compare only when this value implements IComparable;
                        ' otherwise control falls through to the type-mismatch error.
                        Dim icmp = TryCast(Value, IComparable)
                        If icmp IsNot Nothing Then
                            Return icmp.CompareTo(var.Value)
                        End If
                End Select
        End Select
        ' Reached by any pairing not returned above, for example an Object against an Error
        ' variant.
        VB6Errors.TypeMismatch()
#Disable Warning BC42105
        Return Nothing
#Enable Warning BC42105
    End Function

    ''' <summary>
    '''   Compares this variant to the specified obj for pseudo-equality following VB6 rules
    '''   for different data type combinations. Returns 0 if equal, 1 if this variant
    '''   is greater and -1 if this variant is less.
    ''' </summary>
    Public Function CompareTo(obj As Object) As VB6Variant
        Dim var As New VB6Variant
        ' TryCastToVB6Variant hands back a wrapped variant as is; otherwise it replaces the ByRef
        ' obj with its default member, so the checks below see the resolved value.
        If TryCastToVB6Variant(obj, var) Then
            Return CompareTo(var)
        End If

        ' Else map to VB6 through string, numeric or default member
        If IsNull Then
            Return Me
        ElseIf TypeOf obj Is String OrElse TypeOf obj Is Char Then
            Return CompareTo(CStr(obj))
        Else
            Return CompareTo(VB6Methods.CDbl6(obj))
        End If
    End Function

#End Region

    ''' <summary>
    ''' Maps a .NET type to its VariantType code, with enums using their underlying integer type
    ''' first.
    ''' </summary>
    Friend Shared Function GetVarType(ty As System.Type) As VariantType
        If ty.IsEnum Then
            ty = [Enum].GetUnderlyingType(ty)
        End If

        ' Arrays OR the Array flag onto the element's code, so an Integer array becomes Array Or
        ' Integer.
        If ty.IsArray Then
            Return (VariantType.Array Or
                GetVarType(ty.GetElementType))
        End If

        ' The tests run in order: Decimal maps to CurrencyVariantType, Exception types to Error,
        ' both null types to Null, and any other structure becomes UserDefinedType while any other
        ' class becomes Object.
        Return If(
            ty Is GetType(Boolean), VariantType.Boolean,
            If(ty Is GetType(Byte), VariantType.Byte,
            If(ty Is GetType(Char), VariantType.Char,
            If(ty Is GetType(Short), VariantType.Short,
            If(ty Is GetType(Integer), VariantType.Integer,
            If(ty Is GetType(Long), VariantType.Long,
            If(ty Is GetType(Single), VariantType.Single,
            If(ty Is GetType(Double), VariantType.Double,
            If(ty Is GetType(Decimal), CurrencyVariantType,
            If(ty Is GetType(String), VariantType.String,
            If(ty Is GetType(Date), VariantType.Date,
            If(GetType([Exception]).IsAssignableFrom(ty), VariantType.Error,
            If(ty Is GetType(DBNull), VariantType.Null,
            If(ty Is GetType(DAONull), VariantType.Null,
            If(ty Is GetType(VB6Variant), VariantType.Variant,
            If(ty.IsValueType, VariantType.UserDefinedType,
              VariantType.Object))))))))))))))))
    End Function

    ''' <summary>
    ''' Determines if the text contains a valid Integer
    ''' </summary>
    Private Shared Function IsInteger(ByVal text As String) As Boolean
        Dim int As Integer
        ' Integer.TryParse with default styles rejects text such as "1.5" or "", returning False.
        Return Integer.TryParse(text, int)
    End Function

    ''' <summary>
    ''' Determines if the text contains a valid Double
    ''' </summary>
    Private Shared Function IsDouble(ByVal text As String) As Boolean
        Dim result As New Double
        ' Double.TryParse with default styles uses the current culture and accepts exponents and
        ' thousands separators.
        Return Double.TryParse(text, result)
    End Function

    ''' <summary>
    ''' Determines if the object contains a valid Integer
    ''' </summary>
    Private Shared Function IsInteger(ByVal obj As Object) As Boolean
        ' The object is first turned into text by Functions.FixNullString, and that text is what
        ' gets parsed.
        Return IsInteger(Functions.FixNullString(obj))
    End Function

    ''' <summary>
    ''' Determines if the object contains a valid Double
    ''' </summary>
    Private Shared Function IsDouble(ByVal obj As Object) As Boolean
        Return IsDouble(Functions.FixNullString(obj))
    End Function

    ''' <summary>
    ''' Returns True only for a Null variant; in every other case it rewrites the ByRef obj,
    ''' unwrapping a variant and resolving a default member, so the caller goes on with the resolved
    ''' value.
    ''' </summary>
    Private Shared Function CheckIsNull(ByRef obj As Object) As Boolean
        If obj Is Nothing Then
            ' Nothing is passed to InvalidUseOfNull instead of being resolved.
            VB6Errors.InvalidUseOfNull()
        End If

        Dim var As VB6Variant
        If TypeOf obj Is VB6Variant Then
            var = DirectCast(obj, VB6Variant)
            If var.IsNull Then
                Return True
            End If
            obj = var.Value
        End If

        ' Get default value for variables of type object with default member.
        ' They must be treated like VB6, not like .NET
        obj = VB6SpecialMethods.GetDefaultMember6(obj)
        Return False
    End Function


    ''' <summary>
    ''' Returns True with the variant in var; otherwise obj is rewritten to its default member,
    ''' which the caller reads after the call.
    ''' </summary>
    Private Shared Function TryCastToVB6Variant(ByRef obj As Object,
      ByRef var As VB6Variant) As Boolean
        If obj Is Nothing Then
            VB6Errors.NullReference()
        End If
        If TypeOf obj Is VB6Variant Then
            var = DirectCast(obj, VB6Variant)
            Return True
        End If

        ' Get default value for variables of type object with default member.
        ' They must be treated like VB6, not like .NET
        obj = VB6SpecialMethods.GetDefaultMember6(obj)
        Return False
    End Function


    ''' <summary>
    ''' Produces the text used for string comparison and ToString, resolving Empty to "" and object
    ''' variants to their default member.
    ''' </summary>
    Private Function GetStringValue() As String

        Dim result As Object = Me.Value
        Select Case VarType
            Case VariantType.Empty
                result = ""
            Case VariantType.Null
                VB6Errors.InvalidUseOfNull()
            Case VariantType.Object
                ' Get default value for variables of type object with default member.
                result = VB6SpecialMethods.GetDefaultMember6(result)
            Case VariantType.Date
                result = CStr(result)
            Case Else
                ' A Guid is written in the braced "B" format.
                If TypeOf Me.Value Is Guid Then
                    result = DirectCast(result, Guid).ToString("B")
                ElseIf (VarType And VariantType.Array) <> 0 OrElse
                  VarType = VariantType.DataObject OrElse
                  VarType = VariantType.UserDefinedType Then
                    VB6Errors.TypeMismatch()
                End If
        End Select

        ' A Nothing result, such as an object whose default member is Nothing, becomes the
        ' zero-length string.
        If result Is Nothing Then
            result = ""
        End If
        Return result.ToString
    End Function

    ''' <summary>
    ''' Follows the same resolution as GetStringValue but ends in CDbl, so an object's default
    ''' member must convert to a number.
    ''' </summary>
    Private Function GetNumericValue() As Double
        Dim result As Object = Me.Value
        Select Case VarType
            Case VariantType.Empty
                result = 0
            Case VariantType.Null
                VB6Errors.InvalidUseOfNull()
            Case VariantType.Object
                ' Get default value for variables of type object with default member.
                result = VB6SpecialMethods.GetDefaultMember6(result)
            Case Else
                If (VarType And VariantType.Array) <> 0 OrElse
                  VarType = VariantType.DataObject OrElse
                  VarType = VariantType.UserDefinedType Then
                    VB6Errors.TypeMismatch()
                End If
        End Select

        ' Nothing becomes 0, so an object without a default value compares as zero.
        If result Is Nothing Then
            result = 0
        End If
        Return CDbl(result)
    End Function

    Private Function IsDecimal() As Boolean
        Return VarType = VariantType.Currency OrElse
               VarType = VariantType.Decimal
    End Function

    ''' <summary>
    ''' Decimal values are classified as Currency unless TreatCurrencyAsDecimal is set, in which
    ''' case they are Decimal.
    ''' </summary>
    Private Shared ReadOnly Property CurrencyVariantType As VariantType
        Get
            If TreatCurrencyAsDecimal Then
                Return VariantType.Decimal
            End If
            Return VariantType.Currency
        End Get
    End Property

    ''' <summary>
    ''' Chooses the result type for two operands: equal types keep that type, Decimal wins next,
    ''' then Double, and a String with a Single widens to Double; any other mix takes this variant's
    ''' Type, so Integer with Decimal gives Decimal.
    ''' </summary>
    Private Function CombinedType(var As VB6Variant) As VariantType
        Dim type1 = VarType
        Dim type2 = var.VarType
        If type1 = type2 Then Return type1

        If type1 = VariantType.Decimal OrElse
          type2 = VariantType.Decimal Then
            Return VariantType.Decimal
        End If

        If type1 = VariantType.Double OrElse
          type2 = VariantType.Double OrElse
          Type = VariantType.String AndAlso var.Type = VariantType.Single OrElse
          Type = VariantType.Single AndAlso var.Type = VariantType.String Then
            Return VariantType.Double
        End If

        Return Type
    End Function

    ''' <summary>
    ''' Chooses the VB6 error for a zero divisor: any Decimal operand gives division by zero;
    ''' otherwise a non-Empty nonzero numerator gives division by zero, and a zero or Empty
    ''' numerator gives overflow, so 5/0 and 0/0 raise different errors.
    ''' </summary>
    Private Shared Sub RaiseDivisionByZeroError(numerator As VB6Variant, denominator As VB6Variant)
        If numerator.VarType = VariantType.Decimal OrElse
          denominator.VarType = VariantType.Decimal Then
            VB6Errors.DivisionByZero()
        Else
            If numerator.VarType <> VariantType.Empty AndAlso
              VB6Methods.CDbl6(numerator.Value) <> 0 Then
                VB6Errors.DivisionByZero()
            Else
                VB6Errors.Overflow()
            End If
        End If
    End Sub

    Private Shared Function CanConvertToSingle(num As Double) As Boolean
        ' Inclusive check against plus and minus Single.MaxValue; NaN fails both comparisons and
        ' returns False, so callers compare it as Double.
        Return num >= -System.Single.MaxValue AndAlso
               num <= System.Single.MaxValue
    End Function

    Private Shared Function CanConvertToDecimal(num As Double) As Boolean
        ' Checks against plus and minus Decimal.MaxValue with the comparison done in Double; NaN
        ' returns False.
        Return num >= -CDec(Decimal.MaxValue) AndAlso
               num <= CDec(Decimal.MaxValue)
    End Function


    ''' <summary>
    ''' Returns a String representation of this instance.
    ''' </summary>
    ''' <returns>
    ''' A String representation of this instance.
    ''' </returns>
    Public Overrides Function ToString() As String
        ' The checks run in order, so Empty or a Nothing value gives "" before the Null, missing
        ' and error tests.
        If VarType = VariantType.Empty OrElse Value Is Nothing Then
            Return ""
        ElseIf VarType = VariantType.Null Then
            Return "Null"
        ElseIf IsMissing Then
            ' A missing argument reads as error 448 before the general Error case, which prefixes
            ' "Error " to the stored value's text.
            Return "Error 448"
        ElseIf IsError Then
            Return "Error " & GetStringValue()
        ElseIf (VarType And VariantType.Array) <> 0 Then
            VB6Errors.TypeMismatch()
            Return Nothing
        End If
        Return GetStringValue()
    End Function

    ''' <summary>
    ''' A UserDefinedType holding the zero-length string reports as Empty, so every check built on
    ''' VarType treats it as Empty; other variants report Type unchanged.
    ''' </summary>
    Friend ReadOnly Property VarType As VariantType
        Get
            If Type = VariantType.UserDefinedType AndAlso
              "".Equals(Value) Then
                Return VariantType.Empty
            End If
            Return Type
        End Get
    End Property

    ''' <summary>
    ''' Numeric kinds are True without looking at the value; a String is numeric only if
    ''' Double.TryParse accepts it, so "1e3" is True and "" is False, while Date, Char and Empty are
    ''' False.
    ''' </summary>
    Friend ReadOnly Property IsNumeric As Boolean
        Get
            Select Case VarType
                Case VariantType.Boolean, VariantType.Byte, VariantType.Short,
                     VariantType.Integer, VariantType.Long, VariantType.Single,
                     VariantType.Double, VariantType.Decimal, VariantType.Currency
                    Return True
                Case VariantType.String
                    Dim text = CStr(Me.Value)
                    Dim result As Double = 0.0#
                    Return Double.TryParse(text, result)
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Friend ReadOnly Property IsArray As Boolean
        Get
            Return (VarType And VariantType.Array) <> 0
        End Get
    End Property

    Friend ReadOnly Property IsEmpty As Boolean
        Get
            ' Same as Var.VarType = VariantType.Empty
            Return VarType = VariantType.Empty
        End Get
    End Property

    Friend ReadOnly Property IsNull As Boolean
        Get
            ' Besides the Null code, a DBNull or DAONull value stored under any type counts as
            ' Null.
            Return VarType = VariantType.Null OrElse
                   TypeOf Value Is DBNull OrElse
                   TypeOf Value Is DAONull
        End Get
    End Property

    Friend ReadOnly Property IsError As Boolean
        Get
            Return VarType = VariantType.Error
        End Get
    End Property

    Friend ReadOnly Property IsMissing As Boolean
        Get
            ' A missing optional argument is an Error variant whose value equals one fixed marker
            ' string, and this compares against that marker.
            Return IsError AndAlso
                   ("(Missing Value)" & vbVerticalTab & vbFormFeed).Equals(Value)
        End Get
    End Property

    ''' <summary>
    ''' The Array flag is stripped so the element type is named, and VB6 names are used: Short reads
    ''' "Integer", while Integer and Long read "Long".
    ''' </summary>
    Friend ReadOnly Property TypeName As String
        Get
            Select Case VarType And Not VariantType.Array
                Case VariantType.Empty
                    TypeName = "Empty"
                    Exit Select
                Case VariantType.Short
                    TypeName = "Integer"
                    Exit Select
                Case VariantType.Integer, VariantType.Long
                    TypeName = "Long"
                    Exit Select
                Case VariantType.Single
                    TypeName = "Single"
                    Exit Select
                Case VariantType.Double
                    TypeName = "Double"
                    Exit Select
                Case VariantType.Currency
                    TypeName = "Currency"
                    Exit Select
                Case VariantType.Date
                    TypeName = "Date"
                    Exit Select
                Case VariantType.String, VariantType.Char
                    TypeName = "String"
                    Exit Select
                Case VariantType.Error
                    TypeName = "Error"
                    Exit Select
                Case VariantType.Boolean
                    TypeName = "Boolean"
                    Exit Select
                Case VariantType.Variant
                    TypeName = "Variant"
                    Exit Select
                Case VariantType.DataObject, VariantType.UserDefinedType
                    TypeName = "Object"
                    Exit Select
                Case VariantType.Decimal
                    TypeName = "Decimal"
                    Exit Select
                Case VariantType.Byte
                    TypeName = "Byte"
                    Exit Select
                Case Else
                    ' Unlisted codes, such as Object and Null, return TypeName6 of the value
                    ' directly, skipping the Null and array adjustments below.
                    Return VB6Methods.TypeName6(Value)
            End Select

            ' This catches a DBNull or DAONull value stored under a listed type.
            If IsNull Then TypeName = "Null"

            ' "()" is appended for arrays, so an array of Short reads "Integer()".
            If (VarType And VariantType.Array) <> 0 Then TypeName &= "()"
        End Get
    End Property

#Region "Internal conversions"

    Public Function ToNumber() As Double
        ' Currency, Char, Object and other unlisted kinds raise type mismatch, and the 0 after
        ' that call is the fallback return.
        Select Case VarType
            Case VariantType.Empty
                Return 0
            Case VariantType.Boolean, VariantType.Byte, VariantType.Short, VariantType.Integer, VariantType.Long,
                 VariantType.Single, VariantType.Double, VariantType.Decimal
                Return CDbl(Value)
            Case VariantType.Date
                ' Dates become whole days from the base date literal; TimeSpan.Days truncates, so
                ' noon three days after it gives 3 and the time of day is lost.
                Return CDate(Value).Subtract(#12/30/1899#).Days
            Case VariantType.String
                ' Strings use CDbl, so text that is not numeric throws InvalidCastException.
                Return CDbl(Value)
            Case Else
                VB6Errors.TypeMismatch()
                Return 0
        End Select
    End Function

    Public Function ToDate() As Date
        Select Case VarType
            Case VariantType.Boolean, VariantType.Byte, VariantType.Short,
                 VariantType.Integer, VariantType.Long, VariantType.Single,
                 VariantType.Double, VariantType.Decimal
                ' Numbers count days from the base date literal, with the fraction as time of day,
                ' so 1.5 gives noon on the following day.
                Return #12/30/1899#.AddDays(CDbl(Value))
            Case VariantType.Date
                Return CDate(Value)
            Case VariantType.String
                Return VB6Methods.CDate6(Value)
            Case Else
                VB6Errors.TypeMismatch()
                Return #12/30/1899#
        End Select
    End Function

    Private Function ToInt32() As Integer
        ' Int floors, so 2.7 gives 2 and -2.7 gives -3, and the range check then raises error 6
        ' before CInt could fail.
        Dim num = Int(CDbl(Value))

        ' Do range check
        If num < Int32.MinValue OrElse
          num > Int32.MaxValue Then
            Err.Raise(6) ' overflow
        End If

        ' Return result
        Return CInt(num)
    End Function

    ''' <summary>
    ''' Uses the same whole-day count as the instance ToNumber, dropping any time of day.
    ''' </summary>
    Private Shared Function ToNumber(dateValue As Date) As Double
        Return dateValue.Subtract(#12/30/1899#).Days
    End Function

#End Region

    Public Function LBound(Optional rank As Integer = 1) As Integer
        ' rank is one-based as in VB6 while GetLowerBound is zero-based, so LBound() asks for
        ' dimension 0.
        Return GetInnerArray.GetLowerBound(rank - 1)
    End Function

End Structure
