' Supplies the VB6 numeric, character, comparison and financial functions. Most overloads hand
' their argument unchanged to VB6Methods or VB6Support. The rest call Microsoft.VisualBasic's
' Strings, Conversion, Interaction and Financial modules directly. Overloads are chosen by the
' caller's static type, and some change the result type: Abs of a Boolean gives Integer, and Abs
' or Round of a String gives Double. IIf(Of T) relies on this class's private ConvertValue to turn
' the chosen part into T.
Partial Public Class VB6Helpers

#Region " Math Methods "

#Region " Abs "

    ''' <summary>
    ''' Returns the absolute value of a number.
    ''' </summary>
    ''' <param name="value">Value can be any numeric expression or a string capable of conversion to an object of type
    ''' Double. If value contains Nothing (null), Nothing is returned; if it is an uninitialized variable, 0 is returned.</param>
    ''' <returns>For numbers, the absolute value returned has the same type as the number argument.
    ''' For string arguments, the absolute value returned is always a Double. </returns>
    Public Shared Function Abs(ByVal value As VB6Variant) As VB6Variant
      ' VB6Variant in and VB6Variant out, so a Variant keeps its Variant form through Abs.
      Return VB6Methods.Abs6(value)
    End Function

    ''' <summary>
    ''' Returns the absolute value of a number.
    ''' </summary>
    Public Shared Function Abs(ByVal value As SByte) As SByte
      Return VB6Methods.Abs6(value)
    End Function

    ''' <summary>
    ''' Returns the absolute value of a number.
    ''' </summary>
    Public Shared Function Abs(ByVal value As Short) As Short
      Return VB6Methods.Abs6(value)
    End Function

    ''' <summary>
    ''' Returns the absolute value of a number.
    ''' </summary>
    Public Shared Function Abs(ByVal value As Integer) As Integer
      Return VB6Methods.Abs6(value)
    End Function

    ''' <summary>
    ''' Returns the absolute value of a number.
    ''' </summary>
    Public Shared Function Abs(ByVal value As Long) As Long
      Return VB6Methods.Abs6(value)
    End Function

    ''' <summary>
    ''' Returns the absolute value of a number.
    ''' </summary>
    Public Shared Function Abs(ByVal value As Object) As Object
      Return VB6Methods.Abs6(value)
    End Function

    ''' <summary>
    ''' Returns the absolute value of a number.
    ''' </summary>
    Public Shared Function Abs(ByVal value As Single) As Single
      Return VB6Methods.Abs6(value)
    End Function

    ''' <summary>
    ''' Returns the absolute value of a number.
    ''' </summary>
    Public Shared Function Abs(ByVal value As Boolean) As Integer
      Return VB6Methods.Abs6(value)
    End Function

    ''' <summary>
    ''' Returns the absolute value of a number.
    ''' </summary>
    Public Shared Function Abs(ByVal value As Double) As Double
      Return VB6Methods.Abs6(value)
    End Function

    ''' <summary>
    ''' Returns the absolute value of a number.
    ''' </summary>
    Public Shared Function Abs(ByVal value As String) As Double
      Return VB6Methods.Abs6(value)
    End Function

    ''' <summary>
    ''' Returns the absolute value of a number.
    ''' </summary>
    Public Shared Function Abs(ByVal value As Decimal) As Decimal
      Return VB6Methods.Abs6(value)
    End Function

#End Region

#Region " Functions "

#Region " Chr "

    ''' <summary>
    ''' Returns character associated with the specified character code.
    ''' </summary>
    Public Shared Function Chr(ByVal charCode As Int32) As String
      ' Strings.Chr returns a Char, which is turned into a String here. Codes 128–255 map through
      ' the current ANSI code page, and codes outside -32768 to 65535 throw ArgumentException.
      Return Microsoft.VisualBasic.Strings.Chr(charCode).ToString()
    End Function

#End Region

#Region " ChrW "

    ''' <summary>
    ''' Returns character associated with the specified character code.
    ''' </summary>
    Public Shared Function ChrW(ByVal charCode As Int32) As String
      ' ChrW treats charCode as a UTF-16 code unit with no code page; its Char result widens to
      ' String implicitly.
      Return Microsoft.VisualBasic.Strings.ChrW(charCode)
    End Function

#End Region

#Region " Numeric functions "

    Public Shared Function Div(ByVal num1 As Double, ByVal num2 As Double) As Double
      Return VB6Support.Div6(num1, num2)
    End Function

    Public Shared Function Div(ByVal num1 As Object, ByVal num2 As Object) As Double
      Return VB6Support.Div6(num1, num2)
    End Function

    Public Shared Function Fix(ByVal expression As Object) As Integer
      ' Conversion.Fix drops the fraction toward zero, so Fix(-2.7) is -2, and CInt then narrows
      ' the result. The value is already whole, so CInt's rounding never applies, but results
      ' beyond Integer range throw OverflowException.
      Return CInt(Conversion.Fix(expression))
    End Function

    Public Shared Function Int(ByVal expression As Object) As Double
      ' Conversion.Int rounds down instead, so Int(-2.7) is -3 while Fix gives -2; the result
      ' stays a Double.
      Return CDbl(Conversion.Int(expression))
    End Function

    Public Shared Function Hex(ByVal expression As Object) As String
      ' Conversion.Hex and Oct write negatives in two's complement at the width of the argument's
      ' type, so Hex(-1) as an Integer is "FFFFFFFF".
      Return Conversion.Hex(expression)
    End Function

    Public Shared Function Oct(ByVal expression As Object) As String
      Return Conversion.Oct(expression)
    End Function

    Public Shared Function Val(ByVal expression As Object) As Double
      ' Conversion.Val reads leading numeric text, ignores spaces and stops at the first character
      ' it can't use. So Val("12 34abc") is 1234 and Val("&H1F") is 31.
      Return Conversion.Val(expression)
    End Function

    Public Shared Function Sign(ByVal value As Object) As Long
      Return VB6Methods.Sign6(value)
    End Function

    Public Shared Function Sqrt(ByVal value As Object) As Double
      Return VB6Methods.Sqrt6(value)
    End Function

    Public Shared Function Round(ByVal value As VB6Variant, Optional ByVal numDigits As Integer = 0) As VB6Variant
      Return VB6Methods.Round6(value, numDigits)
    End Function

    Public Shared Function Round(ByVal value As Byte, Optional ByVal numDigits As Integer = 0) As Byte
      Return VB6Methods.Round6(value, numDigits)
    End Function

    Public Shared Function Round(ByVal value As Decimal, Optional ByVal numDigits As Integer = 0) As Decimal
      Return VB6Methods.Round6(value, numDigits)
    End Function

    Public Shared Function Round(ByVal value As Double, Optional ByVal numDigits As Integer = 0) As Double
      Return VB6Methods.Round6(value, numDigits)
    End Function

    Public Shared Function Round(ByVal value As Short, Optional ByVal numDigits As Integer = 0) As Short
      Return VB6Methods.Round6(value, numDigits)
    End Function

    Public Shared Function Round(ByVal value As Integer, Optional ByVal numDigits As Integer = 0) As Integer
      Return VB6Methods.Round6(value, numDigits)
    End Function

    Public Shared Function Round(ByVal value As Object, Optional ByVal numDigits As Integer = 0) As Object
      Return VB6Methods.Round6(value, numDigits)
    End Function

    Public Shared Function Round(ByVal value As Single, Optional ByVal numDigits As Integer = 0) As Single
      Return VB6Methods.Round6(value, numDigits)
    End Function

    Public Shared Function Round(ByVal value As String, Optional ByVal numDigits As Integer = 0) As Double
      Return VB6Methods.Round6(value, numDigits)
    End Function

#End Region

#Region " Comparison and choice "

    Public Shared Function Concat(ByVal ParamArray args As Object()) As Object
      ' Concat and the comparison helpers return Object rather than String or Boolean, so the
      ' caller receives VB6Support's result untyped.
      Return VB6Support.Concat6(args)
    End Function

    Public Shared Function Equal(ByVal value1 As Object, ByVal value2 As Object) As Object
      Return VB6Support.Equal6(value1, value2)
    End Function

    Public Shared Function NotEqual(ByVal value1 As Object, ByVal value2 As Object) As Object
      Return VB6Support.NotEqual6(value1, value2)
    End Function

    Public Shared Function GreaterEqual(ByVal value1 As Object, ByVal value2 As Object) As Object
      Return VB6Support.GreaterEqual6(value1, value2)
    End Function

    Public Shared Function GreaterThan(ByVal value1 As Object, ByVal value2 As Object) As Object
      Return VB6Support.GreaterThan6(value1, value2)
    End Function

    Public Shared Function LessEqual(ByVal value1 As Object, ByVal value2 As Object) As Object
      Return VB6Support.LessEqual6(value1, value2)
    End Function

    Public Shared Function LessThan(ByVal value1 As Object, ByVal value2 As Object) As Object
      Return VB6Support.LessThan6(value1, value2)
    End Function

    Public Shared Function Choose(ByVal index As Integer, ByVal ParamArray choice As Object()) As Object
      ' Interaction.Choose is 1-based and returns Nothing when index is below 1 or above the
      ' number of choices. So Choose(2, "a", "b") is "b" and Choose(3, "a", "b") is Nothing.
      Return Interaction.Choose(index, choice)
    End Function

    Public Shared Function Choose(ByVal index As Object, ByVal ParamArray choice As Object()) As Object
      ' The keyword CInt rounds halves to even, so an index of 1.5 and an index of 2.5 both select
      ' the second choice. choice is passed on as the same array.
      Return Choose(CInt(index), choice)
    End Function

    Public Shared Function IIf(Of T)(ByVal expression As Boolean, ByVal truePart As T, ByVal falsePart As T) As T
      ' Both truePart and falsePart are evaluated by the caller before the call, as with
      ' Interaction.IIf itself. The chosen part is then converted to T by ConvertValue.
      Return ConvertValue(Of T)(Interaction.IIf(expression, truePart, falsePart))
    End Function

    Public Shared Function IIf(ByVal expression As Object, ByVal truePart As Object, ByVal falsePart As Object) As Object
      ' The keyword CBool turns Nothing into False and numeric text such as "0" into False. It
      ' throws InvalidCastException for text that is neither numeric nor True/False.
      Return Interaction.IIf(CBool(expression), truePart, falsePart)
    End Function

    Public Shared Function Switch(ByVal ParamArray args As Object()) As Object
      ' Interaction.Switch reads args as condition/value pairs and returns the value after the
      ' first True condition, or Nothing if none is True. An odd count throws ArgumentException.
      Return Interaction.Switch(args)
    End Function

    Public Shared Function Partition(ByVal number As Integer, ByVal start As Integer, ByVal stopVal As Integer, ByVal interval As Integer) As String
      ' Interaction.Partition names the interval holding number as "lower:upper", padded with
      ' spaces to a common width. For example, number 15 with start 0, stop 99 and interval 10
      ' falls in the 10 to 19 interval.
      Return Interaction.Partition(number, start, stopVal, interval)
    End Function

#End Region

#Region " Financial "

    Public Shared Function DDB(ByVal cost As Double, ByVal salvage As Double, ByVal life As Double, ByVal period As Double, Optional ByVal factor As Double = 2) As Double
      ' A factor of 2 gives double-declining-balance depreciation; other factors change the rate.
      Return Financial.DDB(cost, salvage, life, period, factor)
    End Function

    Public Shared Function FV(ByVal rate As Double, ByVal nPer As Double, ByVal pmt As Double, Optional ByVal pv As Double = 0, Optional ByVal due As DueDate = DueDate.EndOfPeriod) As Double
      Return Financial.FV(rate, nPer, pmt, pv, due)
    End Function

    Public Shared Function IPmt(ByVal rate As Double, ByVal per As Double, ByVal nPer As Double, ByVal pv As Double, Optional ByVal fv As Double = 0, Optional ByVal due As DueDate = DueDate.EndOfPeriod) As Double
      Return Financial.IPmt(rate, per, nPer, pv, fv, due)
    End Function

    Public Shared Function IRR(ByVal valueArray As Double(), Optional ByVal guess As Double = 0) As Double
      Return Financial.IRR(valueArray, guess)
    End Function

    Public Shared Function MIRR(ByVal valueArray As Double(), ByVal financeRate As Double, ByVal reinvestRate As Double) As Double
      Return Financial.MIRR(valueArray, financeRate, reinvestRate)
    End Function

    Public Shared Function NPer(ByVal rate As Double, ByVal pmt As Double, ByVal pv As Double, Optional ByVal fv As Double = 0, Optional ByVal due As Integer = 0) As Double
      ' due is an Integer here and is cast to DueDate: 0 is EndOfPeriod and 1 is BegOfPeriod.
      Return Financial.NPer(rate, pmt, pv, fv, CType(due, DueDate))
    End Function

    Public Shared Function NPV(ByVal rate As Double, ByVal valueArray As Double()) As Double
      Return Financial.NPV(rate, valueArray)
    End Function

    Public Shared Function Pmt(ByVal rate As Double, ByVal nPer As Double, ByVal pv As Double, Optional ByVal fv As Double = 0, Optional ByVal due As DueDate = DueDate.EndOfPeriod) As Double
      ' With a zero rate Financial.Pmt spreads the value evenly and flips the sign, so Pmt(0, 10,
      ' 1000) is -100.
      Return Financial.Pmt(rate, nPer, pv, fv, due)
    End Function

    Public Shared Function PPmt(ByVal rate As Double, ByVal per As Double, ByVal nPer As Double, ByVal pv As Double, Optional ByVal fv As Double = 0, Optional ByVal due As DueDate = DueDate.EndOfPeriod) As Double
      Return Financial.PPmt(rate, per, nPer, pv, fv, due)
    End Function

    Public Shared Function PV(ByVal rate As Double, ByVal nPer As Double, ByVal pmt As Double, Optional ByVal fv As Double = 0, Optional ByVal due As DueDate = DueDate.EndOfPeriod) As Double
      Return Financial.PV(rate, nPer, pmt, fv, due)
    End Function

    Public Shared Function Rate(ByVal nPer As Double, ByVal pmt As Double, ByVal pv As Double, Optional ByVal fv As Double = 0, Optional ByVal due As DueDate = DueDate.EndOfPeriod, Optional ByVal guess As Integer = 0) As Double
      ' guess is an Integer here and widens to the Double that Financial.Rate expects.
      Return Financial.Rate(nPer, pmt, pv, fv, due, guess)
    End Function

    Public Shared Function SLN(ByVal cost As Double, ByVal salvage As Double, ByVal life As Double) As Double
      ' Straight-line depreciation is (cost - salvage) / life, so SLN(1000, 100, 9) is 100 per
      ' period.
      Return Financial.SLN(cost, salvage, life)
    End Function

    Public Shared Function SYD(ByVal cost As Double, ByVal salvage As Double, ByVal life As Double, ByVal period As Double) As Double
      ' Sum-of-years digits is (cost - salvage) × (life - period + 1) × 2 / (life × (life + 1)).
      ' So SYD(1000, 100, 9, 1) is 900 × 9 × 2 / 90 = 180.
      Return Financial.SYD(cost, salvage, life, period)
    End Function

#End Region

#End Region

#End Region

  End Class
