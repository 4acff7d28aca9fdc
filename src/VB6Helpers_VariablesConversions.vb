Partial Public Class VB6Helpers

#Region " Conversion Functions "

#Region " CBool "

    ''' <summary>
    ''' Returns result of implicitly converting expression to a Boolean
    ''' </summary>
    ''' <param name="expression">Value to convert.</param>
    ''' <returns>This function returns a Boolean value.</returns>
    ''' <remarks>A nonzero value is converted to True; zero is converted to False. Character values are converted to True or False if they can be interpreted as numeric values; if not, an exception is thrown quoting errBooleanFormatInvalid.</remarks>
    Public Shared Function [CBool](ByVal expression As Object) As Boolean
      ' The unbracketed CBool is the language conversion, not this method, so there is no
      ' recursion; it throws InvalidCastException for text that isn't True, False or a number.
      Return CBool(expression)
    End Function

#End Region

#Region " CByte "

    ''' <summary>
    ''' Converts expression to a Byte
    ''' </summary>
    ''' <param name="expression">Value to convert.</param>
    ''' <returns>Returns result of implicitly converting expression to a Byte type.</returns>
    Public Shared Function [CByte](ByVal expression As Object) As Byte
      ' Intrinsic CByte: throws OverflowException outside 0 to 255 and rounds fractions half to
      ' even.
      Return CByte(expression)
    End Function

#End Region

#Region " CDate "

    ''' <summary>
    ''' Returns expression implicitly converted to a Date.
    ''' </summary>
    ''' <param name="expression">Value to convert.</param>
    ''' <returns>This function returns a Date value.</returns>
    Public Shared Function [CDate](ByVal expression As Object) As DateTime
      ' Goes through CDate6 rather than the intrinsic CDate.
      Return VB6Methods.CDate6(expression)
    End Function

#End Region

#Region " CDbl "

    ''' <summary>
    ''' Converts expression to a Double.
    ''' </summary>
    ''' <param name="expression">Value to convert.</param>
    ''' <returns>Returns result of converting expression to a Double.</returns>
    Public Shared Function [CDbl](ByVal expression As Object) As Double
      Return VB6Methods.CDbl6(expression)
    End Function

#End Region

#Region " CDec "

    ''' <summary>
    '''Converts expression to a Decimal
    ''' </summary>
    ''' <param name="expression">Value to convert.</param>
    ''' <returns>This function returns a Decimal value.</returns>
    Public Shared Function [CDec](ByVal expression As Object) As Decimal
      ' Intrinsic CDec; Nothing converts to 0.
      Return CDec(expression)
    End Function

#End Region

#Region " CInt "

    ''' <summary>
    ''' Converts expression to an Integer.
    ''' </summary>
    ''' <param name="expression">Required. Value to convert.</param>
    ''' <remarks>Integer is a signed, 32-bit value. It holds values that range from –2,147,483,648 through 2,147,483,647.</remarks>
    Public Shared Function [CInt](ByVal expression As Object) As Integer
      ' The intrinsic CInt can't convert a Color, so it is turned into its OLE value first. Other
      ' values round half to even: 2.5 gives 2, 3.5 gives 4.
      If TypeOf expression Is Drawing.Color Then
        Return ToOleColor(DirectCast(expression, Drawing.Color))
      End If
      Return CInt(expression)
    End Function

#End Region

#Region " CObj "

    ''' <summary>
    ''' Converts expression to an Object.
    ''' </summary>
    ''' <param name="expression">Required. Object representing source value to be converted.</param>
    ''' <returns>This function returns an Object value.</returns>
    Public Shared Function [CObj](ByVal expression As Object) As Object
      ' The argument itself is returned; nothing is copied.
      Return expression
    End Function

#End Region

#Region " CShort "

    Public Shared Function [CShort](ByVal expression As Object) As Short
      Return CShort(expression)
    End Function

#End Region

#Region " CSng "

    ''' <summary>
    ''' Converts expression to a Single.
    ''' </summary>
    ''' <param name="expression">Required. Value to convert.</param>
    ''' <returns>This function returns a Single value.</returns>
    Public Shared Function [CSng](ByVal expression As Object) As Single
      Return CSng(expression)
    End Function

#End Region

#Region " CStr "

    ''' <summary>
    ''' Converts expression to a String.
    ''' </summary>
    ''' <param name="expression">Required. Value to convert.</param>
    ''' <returns>This function returns a String value.</returns>
    Public Shared Function [CStr](ByVal expression As Object) As String
      Return CStr(expression)
    End Function

    Public Shared Function CStrNull(ByVal expression As Object) As String
      ' DBNull gives "" where CStr would throw InvalidCastException; Nothing still gives Nothing.
      If TypeOf expression Is DBNull Then
        Return ""
      End If
      Return CStr(expression)
    End Function

#End Region

#Region " CVar "

    ''' <summary>
    ''' (Undocumented in VB.NET) Copies value in a VB6Variant (for binary compatibility).
    ''' </summary>
    ''' <remarks>WARNING, This function can return Nothing if the inner value is Nothing.
    ''' Use <code>If(value Is VB6Missing, Nothing, New VB6Variant(Of T)(value))</code></remarks>
    Public Shared Function CVar(ByVal value As Object) As VB6Variant
      ' The copy is made by CVar6; the result can be Nothing, as the remarks say.
      Return VB6VariantMethods.CVar6(value)
    End Function

#End Region

#Region " CVarArray "

    ''' <summary>
    ''' (Undocumented in VB.NET) Copies and arrays values aligning to the type in a VB6VariantArray (for binary compatibility).
    ''' </summary>
    Public Shared Function CVarArray(ByVal value As Object) As Object
      Return VB6VariantMethods.CVarArray6(value)
    End Function

#End Region

#End Region

  End Class
