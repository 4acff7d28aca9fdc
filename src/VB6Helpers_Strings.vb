Partial Public Class VB6Helpers

#Region " Strings"

#Region " Strings Functions "

#Region " Asc "

    ''' <summary>
    ''' Returns the character code corresponding to the first letter in a string.
    ''' </summary>
    ''' <param name="str">
    ''' Required. Any valid string expression. If the value is a Null reference
    ''' (Nothing in Visual Basic), an exception is thrown.
    ''' </param>
    ''' <returns>
    ''' An Int32 value representing the character code corresponding to the first letter in a string.
    ''' </returns>
    Public Shared Function Asc(ByVal str As String) As Int32
      ' Asc uses the current ANSI code page and throws ArgumentException for Nothing or "".
      Return Microsoft.VisualBasic.Strings.Asc(str)
    End Function

#End Region

#Region " AscW "

    ''' <summary>
    ''' Returns the character code corresponding to the first letter in a string.
    ''' </summary>
    ''' <param name="str">
    ''' Required. Any valid string expression. If the value is a Null reference
    ''' (Nothing in Visual Basic), an exception is thrown.
    ''' </param>
    ''' <returns>
    ''' An Int32 value representing the character code corresponding to the first letter in a string.
    ''' </returns>
    Public Shared Function AscW(ByVal str As String) As Int32
      ' AscW returns the UTF-16 code unit with no code page involved; Nothing or "" also throws
      ' ArgumentException.
      Return Microsoft.VisualBasic.Strings.AscW(str)
    End Function

#End Region

#Region " AscB "

    ''' <summary>
    ''' Returns the character code corresponding to the first letter in a string.
    ''' </summary>
    ''' <param name="text">A string expression.</param><returns>Returns a Byte containing the character code corresponding to the first letter in a string.</returns>
    ''' <remarks>
    ''' OBSOLETE. Use Asc for an equivalent Asc method.  Use AscW for an equivalent ACW method.
    ''' </remarks>
    Public Shared Function AscB(ByVal text As String) As Byte
      ' Byte-oriented; the result comes from AscB6.
      Return VB6ObsoleteMethods.AscB6(text)
    End Function

#End Region

#Region " ChrB "

    ''' <summary>
    ''' Returns a character corresponding to the specified character code.
    ''' </summary>
    ''' <param name="code">
    ''' Required. AnInt32 value representing the code-unit of the character you want to return. </param>
    ''' <returns>Returns a string containing the specified character code.</returns>
    Public Shared Function ChrB(ByVal code As Byte) As String
      ' Builds the string from a single byte; the result comes from ChrB6.
      Return VB6ObsoleteMethods.ChrB6(code)
    End Function

#End Region

#Region " Byte arrays and encodings "

    Public Shared Function ByteArrayToString(ByVal value As Object) As String
      ' Object overload for late-bound values; Byte() and VB6Array(Of Byte) arguments bind to the
      ' typed overloads.
      Return VB6Support.ByteArrayToString6(value)
    End Function

    Public Shared Function ByteArrayToString(ByVal bytes As Byte()) As String
      Return VB6Support.ByteArrayToString6(bytes)
    End Function

    Public Shared Function ByteArrayToString(ByVal bytes As VB6Array(Of Byte)) As String
      Return VB6Support.ByteArrayToString6(bytes)
    End Function

    Public Shared Function StringToByteArray(ByVal value As Object) As Byte()
      ' Object overload; String arguments bind to the typed overload below.
      Return VB6Support.StringToByteArray6(value)
    End Function

    Public Shared Function StringToByteArray(ByVal text As String) As Byte()
      Return VB6Support.StringToByteArray6(text)
    End Function

    Public Shared Function EncodeInputB(ByVal number As Integer, ByVal filenum As Integer, Optional ByVal returnBytes As Boolean = False) As Object
      ' number counts bytes and filenum is an open file number, as in InputB; returnBytes selects
      ' the form of the result.
      Return VB6Support.EncodeInputB6(number, filenum, returnBytes)
    End Function

    Public Shared Function EncodeLeftB(ByVal text As Object, ByVal length As Integer, Optional ByVal returnByteArray As Boolean = False) As Object
      ' length counts bytes; returnByteArray selects the form of the result.
      Return VB6Support.EncodeLeftB6(text, length, returnByteArray)
    End Function

    Public Shared Function EncodeMidB(ByVal text As Object, ByVal start As Integer, Optional ByVal returnByteArray As Boolean = False) As Object
      ' start counts bytes, like length in EncodeLeftB.
      Return VB6Support.EncodeMidB6(text, start, returnByteArray)
    End Function

    Public Shared Function EncodeMidB(ByVal text As Object, ByVal start As Integer, ByVal length As Integer, Optional ByVal returnByteArray As Boolean = False) As Object
      Return VB6Support.EncodeMidB6(text, start, length, returnByteArray)
    End Function

    Public Shared Function EncodeRightB(ByVal text As Object, ByVal length As Integer, Optional ByVal returnByteArray As Boolean = False) As Object
      Return VB6Support.EncodeRightB6(text, length, returnByteArray)
    End Function

    Public Shared Function EncodeStr(ByVal value As Object, ByVal convType As VBA.VbStrConv, Optional ByVal localeID As Integer = 0, Optional ByVal returnByteArray As Boolean = False) As Object
      ' localeID 0 leaves the locale to EncodeStr6.
      Return VB6Support.EncodeStr6(value, convType, localeID, returnByteArray)
    End Function

#End Region

#Region " Filter "

    ''' <summary>
    ''' Returns a zero-based array containing a subset of a String array based on a specified filter criteria.
    ''' </summary>
    ''' <param name="sourceArray">
    ''' Required. One-dimensional array of strings to be searched.
    ''' If sourceArray is a zero-length string or does not contain any elements that match match, the Filter function returns an empty array.
    ''' An exception is thrown if sourceArray is a null reference (Nothing in Visual Basic).
    ''' </param>
    ''' <param name="match">Required. String to search for.</param>
    ''' <param name="include">
    ''' Optional. Boolean value indicating whether to return substrings that include or exclude match.
    ''' If include is True, the Filter function returns the subset of the array that contains match as a substring.
    ''' If include is False, the Filter function returns the subset of the array that does not contain match as a substring.
    ''' </param>
    ''' <param name="compare">
    ''' Optional. Numeric value indicating the kind of string comparison to use.
    ''' Acceptable values are Microsoft.VisualBasic.CompareMethod.Binary and CompareMethod.Text.
    ''' If you omit this argument, the type of string comparison will be that specified by the Option Compare statement.
    ''' </param>
    ''' <returns>Returns a zero-based array containing a subset of a String array based on a specified filter criteria.</returns>
    ''' <remarks>
    ''' The array returned by the Filter function only contains enough elements to contain the
    ''' number of matched items. If no match is found, Filter returns an empty array. An error occurs
    ''' if sourceArray is a null reference (Nothing in Visual Basic).
    '''
    ''' The Filter function returns the following values.
    '''
    ''' <list type="table">
    '''    <listheader>
    '''       <term>Condition</term>
    '''       <term>Value</term>
    '''     </listheader>
    ''' <item>
    '''   <description>No match found in sourceArray.</description>
    '''   <description>An empty array; the Delimiter property is set to a zero-length string, "".</description>
    ''' </item>
    ''' <item>
    ''' <description>sourceArray is a zero-length string, "".</description>
    ''' <description>An empty array; the Delimiter property is set to a zero-length string, "".</description>
    ''' </item>
    ''' <item>
    ''' <description>
    ''' match is an empty string, "", and include is True.
    ''' </description>
    ''' <description>An empty array; the Delimiter property is set to a zero-length string, "".</description>
    ''' </item>
    ''' <item>
    ''' <description>
    ''' match is an empty string, "", and include is False.
    ''' </description>
    ''' <description>
    ''' An array identical to the source array passed as the first argument;
    ''' the Delimiter property is set to a zero-length string, "".
    ''' </description>
    ''' </item>
    ''' </list>
    ''' </remarks>
    Public Shared Function Filter(ByVal sourceArray() As String, ByVal match As String, Optional ByVal include As Boolean = True, Optional ByVal compare As CompareMethod = CompareMethod.Binary) As String()
      ' compare defaults to Binary here, so case counts and the caller's Option Compare setting
      ' has no effect. No match gives a zero-length array, never Nothing.
      Return Microsoft.VisualBasic.Strings.Filter(sourceArray, match, include, compare)
    End Function

#End Region

#Region " Format "

    Public Shared Function Format(ByVal expression As Object, Optional ByVal formatString As String = Nothing, Optional ByVal firstDayOfWeek As FirstDayOfWeek = FirstDayOfWeek.System, Optional ByVal firstWeekOfYear As FirstWeekOfYear = FirstWeekOfYear.System) As String
      ' The week settings default to the system here, unlike DateDiff and DatePart.
      Return VB6Methods.Format6(expression, formatString, firstDayOfWeek, firstWeekOfYear)
    End Function

    Public Shared Function FormatCurrency(ByVal expression As Decimal, Optional ByVal numDigitsAfterDecimal As Integer = -1, Optional ByVal includeLeadingDigit As TriState = TriState.UseDefault, Optional ByVal useParensForNegativeNumbers As TriState = TriState.UseDefault, Optional ByVal groupDigits As TriState = TriState.UseDefault) As String
      ' expression is Decimal, so Double arguments are converted first; -1 digits and UseDefault
      ' take the regional settings.
      Return Strings.FormatCurrency(expression, numDigitsAfterDecimal, includeLeadingDigit, useParensForNegativeNumbers, groupDigits)
    End Function

    Public Shared Function FormatDateTime(ByVal expression As Date, Optional ByVal namedFormat As DateFormat = DateFormat.GeneralDate) As String
      ' GeneralDate shows only the parts that are set: a date at midnight prints without a time.
      Return Strings.FormatDateTime(expression, namedFormat)
    End Function

    Public Shared Function FormatNumber(ByVal expression As Double, Optional ByVal numDigitsAfterDecimal As Integer = -1, Optional ByVal includeLeadingDigit As TriState = TriState.UseDefault, Optional ByVal useParensForNegativeNumbers As TriState = TriState.UseDefault, Optional ByVal groupDigits As TriState = TriState.UseDefault) As String
      ' Same defaults as FormatCurrency; the value stays a Double.
      Return Strings.FormatNumber(expression, numDigitsAfterDecimal, includeLeadingDigit, useParensForNegativeNumbers, groupDigits)
    End Function

    Public Shared Function FormatPercent(ByVal expression As Double, Optional ByVal numDigitsAfterDecimal As Integer = -1, Optional ByVal includeLeadingDigit As TriState = TriState.UseDefault, Optional ByVal useParensForNegativeNumbers As TriState = TriState.UseDefault, Optional ByVal groupDigits As TriState = TriState.UseDefault) As String
      ' The value is multiplied by 100 before formatting, so 0.25 shows as 25 percent.
      Return Strings.FormatPercent(expression, numDigitsAfterDecimal, includeLeadingDigit, useParensForNegativeNumbers, groupDigits)
    End Function

#End Region

#Region " Instr "

    Public Shared Function Instr(ByVal string1 As String, ByVal string2 As String, Optional ByVal compare As CompareMethod = CompareMethod.Binary) As Integer
      ' Positions are 1-based and 0 means not found; an empty string2 in a non-empty string1
      ' returns 1. compare defaults to Binary.
      Return Strings.InStr(string1, string2, compare)
    End Function

    Public Shared Function Instr(ByVal start As Integer, ByVal string1 As String, ByVal string2 As String, Optional ByVal compare As CompareMethod = CompareMethod.Binary) As Integer
      ' start is 1-based; a start below 1 throws ArgumentException.
      Return Strings.InStr(start, string1, string2, compare)
    End Function

#End Region

#Region " InstrB "

    ''' <summary>
    ''' Returns the position of the first occurrence of a substring in a string.
    ''' </summary>
    ''' <param name="text">Required. String to be searched.</param>
    ''' <param name="search">Required. Expression being searched for.</param>
    ''' <param name="compare">Optional. Kind of comparison.</param>
    ''' <returns>If InstrB cannot find a match, it returns 0. If string2 is a zero-length string, it returns 0. If string1 is a zero-length string, it returns 0.</returns>
    ''' <remarks>
    ''' If start isn't set, the search starts with the first character position. If you specify Optional , a start parameter is required.
    ''' Compare can be vbBinaryCompare , which performs a case-sensitive comparison, or vbTextCompare , which performs a case-insensitive comparison. If compare is Nothing Null, an error occurs. If omitted, a binary comparison is performed.
    ''' </remarks>
    ''' <exception cref="ArgumentNullException">search is Nothing Null (Nothing in Visual Basic) </exception>
    Public Shared Function InstrB(
            ByVal text As String,
            ByVal search As String,
            Optional ByVal compare As CompareMethod = CompareMethod.Binary) As Int32
      ' Counts bytes, not characters; the result comes from InstrB6.
      Return VB6ObsoleteMethods.InstrB6(text, search, compare)
    End Function

    ''' <summary>
    ''' Returns the position of the first occurrence of a substring in a string.
    ''' </summary>
    ''' <param name="start">Required. Specifies the starting position for the search.</param>
    ''' <param name="text">Required. String to be searched.</param>
    ''' <param name="search">Required. Expression being searched for.</param>
    ''' <param name="compare">Optional. Kind of comparison.</param>
    ''' <returns>If InstrB cannot find a match, it returns 0. If string2 is a zero-length string, it returns 0. If string1 is a zero-length string, it returns 0.</returns>
    ''' <remarks>
    ''' If start isn't set, the search starts with the first character position. If you specify Optional , a start parameter is required.
    ''' Compare can be vbBinaryCompare , which performs a case-sensitive comparison, or vbTextCompare , which performs a case-insensitive comparison. If compare is Nothing Null, an error occurs. If omitted, a binary comparison is performed.
    ''' </remarks>
    ''' <exception cref="ArgumentNullException">search is Nothing Null (Nothing in Visual Basic) </exception>
    Public Shared Function InstrB(
            ByVal start As Int32,
            ByVal text As String,
            ByVal search As String,
            Optional ByVal compare As CompareMethod = CompareMethod.Binary) As Int32
      Return VB6ObsoleteMethods.InstrB6(start, text, search, compare)
    End Function

#End Region

#Region " InstrRev "

    ''' <summary>
    ''' Returns the position of an occurrence of one string within another,from the end of String.
    ''' </summary>
    ''' <param name="stringCheck">Required. String to be searched.</param><param name="stringMatch">Required. String being searched for.</param><param name="compare">Optional. Numeric value indicating the kind of comparison.</param><param name="start">Optional. Numeric expression that sets the starting position for each search.</param>
    Public Shared Function InstrRev(ByVal stringCheck As String, ByVal stringMatch As String, Optional ByVal start As Int32 = -1, Optional ByVal compare As Microsoft.VisualBasic.CompareMethod = Microsoft.VisualBasic.CompareMethod.Binary) As Int32
      ' start -1 means search from the end; the position returned is still counted from the left.
      Return Microsoft.VisualBasic.Strings.InStrRev(stringCheck, stringMatch, start, compare)
    End Function

#End Region

#Region " Join "

    ''' <summary>
    ''' Returns a String created by joining a number of substrings contained in an  array.
    ''' </summary>
    ''' <param name="sourceArray">Required. One-dimensional array containing substrings to be joined.</param><param name="delimiter">Optional. String character used to separate joined substrings in the returned string.</param><returns>Returns a String.</returns><remarks>Note If the sourceArray parameter is Nothing, an exception is thrown.</remarks>
    Public Shared Function Join(ByVal sourceArray() As String, Optional ByVal delimiter As String = " ") As String
      Return Microsoft.VisualBasic.Strings.Join(sourceArray, delimiter)
    End Function

#End Region

#Region " LeftB - Obsolete "

    ''' <summary>
    ''' Returns a String containing a specified number of characters from the left side of a string.
    ''' </summary>
    ''' <param name="text">Required. String expression from which the  leftmost characters are returned.</param>
    ''' <param name="length">Required. Numeric expression indicating how many bytes to return. If 0, a zero-length string ('&quot;&quot;') is returned. If greater than or equal to the number of bytes in text, the entire string is returned.</param>
    ''' <returns>Returns a String containing a specified number of characters from the left side of a string.</returns>
    <Obsolete("A função LeftB não é suportada. A função LeftB6 se comporta como Left, exceto que considera o comprimento em bytes e não em caracteres.")>
    Public Shared Function LeftB(ByVal text As String, ByVal length As Integer) As String
      ' Bytes are halved with integer division: LeftB(s, 5) returns 2 characters, since every
      ' character counts as 2 bytes.
      Return Microsoft.VisualBasic.Strings.Left(text, length \ 2)
    End Function

#End Region

#Region " Left "

    ''' <summary>
    ''' Returns a String containing a specified number of characters from the left side of a string.
    ''' </summary>
    ''' <param name="str">Required. String expression from which the  leftmost characters are returned.</param>
    ''' <param name="len">Required. Numeric expression indicating how many characters to return. If 0, a zero-length string ('&quot;&quot;') is returned. If greater than or equal to the number of characters in String, the entire string is returned.</param><returns>Returns a String containing a specified number of characters from the left side of a string.</returns>
    Public Shared Function Left(ByVal str As String, ByVal len As Int32) As String
      ' A negative len throws ArgumentException; a len past the end returns the whole string.
      Return Microsoft.VisualBasic.Strings.Left(str, len)
    End Function

#End Region

#Region " LenB - Obsolete "

    ''' <summary>
    ''' Returns the size of a string.
    ''' </summary>
    ''' <param name="text">The string whose length in doubled.</param><returns>Returns an Int32 containing the number of bytes required to store the string.</returns>
    <Obsolete("A função LenB não é suportada. A função LenB6 retorna duas vezes o número de caracteres (se for utilizada uma string como argumento) ou o valor retornado pelo método System.Runtime.InteropServices.Marshal.SizeOf (se for utilizado Structures como argumento).")>
    Public Shared Function LenB(ByVal text As String) As Int32
      ' Twice what Len returns for the text, 2 bytes per character.
      Return Len(text) * 2
    End Function

    <Obsolete("A função LenB não é suportada. A função LenB6 retorna duas vezes o número de caracteres (se for utilizada uma string como argumento) ou o valor retornado pelo método System.Runtime.InteropServices.Marshal.SizeOf (se for utilizado Structures como argumento).")>
    Public Shared Function LenB(ByVal struct As Object) As Int32
      ' Strings follow the 2-bytes-per-character rule; Nothing skips it, and Marshal.SizeOf throws
      ' ArgumentNullException for Nothing and ArgumentException for types without a marshalled
      ' layout.
      If struct IsNot Nothing AndAlso TypeOf struct Is String Then
        Return Len(struct.ToString()) * 2
      End If
      Return System.Runtime.InteropServices.Marshal.SizeOf(struct)
    End Function

#End Region

#Region " Len "

    ''' <summary>
    ''' Returns the number of Characters in a string expression, or the number of bytes required to store a variable (primitive types also include the default
    ''' instance or Nothing and Format.Error values).
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    ''' <returns>An Integer containing the number of bytes required to store the string, or Integer value containing the number
    ''' of bytes required to store the specified object.</returns>
    Public Shared Function Len(ByVal value As String) As Integer
      ' String arguments bind here; how Nothing is counted is left to Len6.
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of Characters in a string expression, or the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As AutoStringBuilder) As Integer
      ' AutoStringBuilder and VB6FixedString have their own overloads so Len6 sees their own type,
      ' not Object.
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of Characters in a string expression, or the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As VB6FixedString) As Integer
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of Characters in a string expression, or the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As VB6Variant) As Integer
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As Boolean) As Integer
      ' One overload per primitive type, so the declared type picks the Len6 version even when the
      ' value is zero or default.
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As [Byte]) As Integer
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As Char) As Integer
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As DateTime) As Integer
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As [Decimal]) As Integer
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As [Double]) As Integer
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As Short) As Integer
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As Integer) As Integer
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As Long) As Integer
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of Characters in a string expression, or the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As Object) As Integer
      ' Object overload for late-bound values; the result depends on the run-time type Len6 finds.
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As [Single]) As Integer
      Return VB6Methods.Len6(value)
    End Function

    ''' <summary>
    ''' Returns the number of bytes required to store a variable.
    ''' </summary>
    ''' <param name="value">Value to evaluate.</param>
    Public Shared Function Len(ByVal value As ValueType) As Integer
      ' ValueType catches structures and any value type without its own overload.
      Return VB6Methods.Len6(value)
    End Function

#End Region

#Region " Case and trimming "

    Public Shared Function LCase(ByVal str As String) As String
      ' Uses the current culture's casing rules.
      Return Strings.LCase(str)
    End Function

    Public Shared Function UCase(ByVal expression As String) As String
      Return Strings.UCase(expression)
    End Function

    Public Shared Function LTrim(ByVal str As String) As String
      ' Only leading spaces are removed.
      Return Strings.LTrim(str)
    End Function

    Public Shared Function Trim(ByVal expression As String) As String
      Return Strings.Trim(expression)
    End Function

    Public Shared Function StrReverse(ByVal expression As String) As String
      Return Strings.StrReverse(expression)
    End Function

#End Region

#Region " Like / StrComp / StrConv / Str / String "

    Public Shared Function [Like](ByVal text As String, ByVal pattern As String, Optional ByVal ignoreCase As Boolean = False) As Boolean
      ' Without ignoreCase the match follows this file's Option Compare setting.
      If Not ignoreCase Then
        Return text Like pattern
      End If
      ' Both sides pass through FixNullString and are lowercased with the current culture before
      ' matching.
      Return FixNullString(text).ToLower() Like FixNullString(pattern).ToLower()
    End Function

    Public Shared Function StrComp(ByVal string1 As Object, ByVal string2 As Object, Optional ByVal compare As CompareMethod = CompareMethod.Binary) As Integer
      ' FixNullString turns Nothing into "" and DBNull into "" through its ToString, so
      ' StrComp(Nothing, DBNull.Value) is 0.
      Return Strings.StrComp(FixNullString(string1), FixNullString(string2), compare)
    End Function

    Public Shared Function StrComp(ByVal string1 As String, ByVal string2 As String, Optional ByVal compare As CompareMethod = CompareMethod.Binary) As Integer
      ' Typed String overload; compare defaults to Binary.
      Return Strings.StrComp(string1, string2, compare)
    End Function

    Public Shared Function StrConv(ByVal value As Object, ByVal conversion As VBA.VbStrConv, Optional ByVal localeID As Integer = 0) As Object
      Return VB6Methods.StrConv6(value, conversion, localeID)
    End Function

    Public Shared Function StrConv(ByVal value As Object, ByVal conversion As VbStrConv, Optional ByVal localeID As Integer = 0) As Object
      ' The enum is cast by its number, so VbStrConv and VBA.VbStrConv must keep matching values.
      Return VB6Methods.StrConv6(value, CType(conversion, VBA.VbStrConv), localeID)
    End Function

    Public Shared Function Str(ByVal value As Object) As String
      ' The formatting rules come from Str6.
      Return VB6Methods.Str6(value)
    End Function

    Public Shared Function [String](ByVal number As Integer, ByVal character As Object) As String
      ' number is the repeat count; character is Object, and String6 decides how a string or a
      ' code becomes the repeated character.
      Return VB6Methods.String6(number, character)
    End Function

#End Region

#Region " LSet "

    ''' <summary>
    ''' Left aligns a string within a string variable, or copies a variable of one user
    ''' defined type to another variable of a different user-defined type.
    ''' </summary>
    ''' <param name="var">Required. String variable to be left aligned.</param>
    ''' <param name="value">Required. A String expression to be left aligned inside of the string variable.</param>
    ''' <remarks>This statement is available only on strongly typed variables.</remarks>
    Public Shared Sub LSet(ByRef var As String, ByVal value As Object)
      ' ByRef so LSet6 can write back into the caller's variable.
      VB6Methods.LSet6(var, value)
    End Sub

    ''' <summary>
    ''' Left aligns a string within a string variable, or copies a variable of one user
    ''' defined type to another variable of a different user-defined type.
    ''' </summary>
    ''' <param name="var">Required. String variable to be left aligned.</param>
    ''' <param name="value">Required. A String expression to be left aligned inside of the string variable.</param>
    ''' <remarks>This statement is available only on strongly typed variables.</remarks>
    Public Shared Sub LSet(ByRef var As String, ByVal value As String)
      VB6Methods.LSet6(var, value)
    End Sub

    ''' <summary>
    ''' Left aligns a string within a string variable, or copies a variable of one user
    ''' defined type to another variable of a different user-defined type.
    ''' </summary>
    ''' <param name="dest">Required. Any variable type other than Object, standard numeric data type, or a String.</param>
    ''' <param name="source">Required. Expression of a user-defined type to be copied.</param>
    ''' <remarks>This statement is available only on strongly typed variables.</remarks>
    <Obsolete("A palavra-chave LSet não tem suporte para estruturas. A versão existente irá tentar fazer a cópia, mas pode provocar erros na aplicação.")>
    <VB6Annotation(WarningID:=VB6WarningID.LSet_Structures)>
    Public Shared Sub LSet(Of TDest As Structure, TSource As Structure)(ByRef dest As TDest, ByVal source As TSource)
      ' Marked Obsolete, so every use between structures gets a compiler warning; both type
      ' parameters must be value types.
      VB6Methods.LSet6_Safe(Of TDest, TSource)(dest, source)
    End Sub

#End Region

#Region " Mid "

    ''' <summary>
    ''' Returns a String containing a specified number of characters from a string.
    ''' </summary>
    ''' <param name="str">Required. String expression from which characters are returned.</param>
    ''' <param name="start">Required. Int32 expression. Character position in String at which the part to be taken begins. If start is greater than the number of characters in String, Mid returns a zero-length string ("").</param>
    ''' <returns>A String containing a specified number of characters from a string.</returns>
    Public Shared Function Mid(ByVal str As String, ByVal start As Int32) As String
      ' start is 1-based; a start below 1 throws ArgumentException and a start past the end
      ' returns "".
      Return Microsoft.VisualBasic.Strings.Mid(str, start)
    End Function

    ''' <summary>
    ''' Returns a String containing a specified number of characters from a string.
    ''' </summary>
    ''' <param name="str">Required. String expression from which characters are returned.</param>
    ''' <param name="start">Required. Int32 expression. Character position in String at which the part to be taken begins. If start is greater than the number of characters in String, Mid returns a zero-length string ("").</param>
    ''' <param name="length">Optional. Int32 expression. Number of characters to return. If omitted or if there are fewer than length characters in the text (including the character at start), all characters from the start position to the end of the string are returned.</param>
    ''' <returns>A String containing a specified number of characters from a string.</returns>
    Public Shared Function Mid(ByVal str As String, ByVal start As Int32, ByVal length As Int32) As String
      ' A negative length throws ArgumentException; a length past the end returns the rest of the
      ' string.
      Return Microsoft.VisualBasic.Strings.Mid(str, start, length)
    End Function


    ''' <summary>
    ''' Replaces a specified number of characters in a String variable with characters from another String.
    ''' </summary>
    ''' <param name="variable">Required. String variable to modify.</param>
    ''' <param name="start">Required. Int32 expression that specifies the position within variable where replacement begins.</param>
    ''' <param name="value">Required. String expression that replaces characters in variable.</param>
    ''' <remarks>
    '''<para>If you omit length, all of the string of the string expression  is used. If start is greater than the number of characters in variable, no characters are replaced. No existing characters are replaced in variable.</para>
    '''<para>For example, string2 contains the names of 12 months:</para>
    '''<para>String2 = "January February March April May June July August September October November December"</para>
    '''<para>To replace the name "March" in string2 with the name "Avr," use the Mid statement with the following arguments.</para>
    '''<para>Mid (string2, 12, 3) = "Avr"</para>
    ''' </remarks>
    Public Shared Function MidSet(ByVal variable As String, ByVal start As Int32, ByVal value As String) As String
      ' variable is ByVal, so MidStmtStr changes only this local copy and callers must use the
      ' return value. The length never changes: MidSet("abcde", 4, "XYZ") gives "abcXY".
      Microsoft.VisualBasic.CompilerServices.StringType.MidStmtStr(variable, start, Integer.MaxValue, value)
      Return variable
    End Function

    ''' <summary>
    ''' Replaces a specified number of characters in a String variable with characters from another String.
    ''' </summary>
    ''' <param name="variable">Required. String variable to modify.</param>
    ''' <param name="start">Required. Int32 expression that specifies the position within variable where replacement begins.</param>
    ''' <param name="length">Optional. Int32 expression that specifies the number of characters replaced. If omitted, all of the string of the string expression  is used.</param>
    ''' <param name="value">Required. String expression that replaces characters in variable.</param>
    ''' <remarks>
    '''<para>If you omit length, all of the string of the string expression  is used. If start is greater than the number of characters in variable, no characters are replaced. No existing characters are replaced in variable.</para>
    '''<para>For example, string2 contains the names of 12 months:</para>
    '''<para>String2 = "January February March April May June July August September October November December"</para>
    '''<para>To replace the name "March" in string2 with the name "Avr," use the Mid statement with the following arguments.</para>
    '''<para>Mid (string2, 12, 3) = "Avr"</para>
    ''' </remarks>
    Public Shared Function MidSet(ByVal variable As String, ByVal start As Int32, ByVal length As Int32, ByVal value As String) As String
      ' At most length characters of value are used: MidSet("abcdef", 2, 2, "XYZ") gives "aXYdef".
      Microsoft.VisualBasic.CompilerServices.StringType.MidStmtStr(variable, start, length, value)
      Return variable
    End Function

#End Region

#Region " MidB - Obsolete "

    ''' <summary>
    ''' Returns a String containing a specified number of characters from a string.
    ''' </summary>
    ''' <param name="text">Required. String expression from which characters are returned.</param><param name="start">Required. Int32 expression. Character position in String at which the part to be taken begins. If start is greater than the number of characters in String, MidB returns a zero-length string ("").</param><returns>Returns a String containing a specified number of bytes from a string.</returns>
    <Obsolete("A função MidB não é suportada. A função MidB6 se comporta como a função Mid, exceto que o argumento de início é computado em bytes ao invés de caracteres.")>
    Public Shared Function MidB(ByVal text As String, ByVal start As Integer) As String
      ' (start + 1) \ 2 maps a 1-based byte position to its character: bytes 1 and 2 give
      ' character 1, bytes 3 and 4 give character 2.
      Return Microsoft.VisualBasic.Strings.Mid(text, (start + 1) \ 2)
    End Function

    ''' <summary>
    ''' Returns a String containing a specified number of characters from a string.
    ''' </summary>
    ''' <param name="text">Required. String expression from which bytes are returned.</param><param name="start">Required. Int32 expression. Byte position in String at which the part to be taken begins. If start is greater than the number of characters in String, MidB returns a zero-length string ("").</param><param name="length">Optional. Int32 expression. Number of bytes to return. If omitted or if there are fewer than length bytes in the text (including the byte at start), all bytes from the start position to the end of the string are returned.</param><returns>Returns a String containing a specified number of bytes from a string.</returns>
    <Obsolete("A função MidB não é suportada. A função MidB6 se comporta como a função Mid, exceto que o argumento de início é computado em bytes ao invés de caracteres.")>
    Public Shared Function MidB(ByVal text As String, ByVal start As Integer, ByVal length As Integer) As String
      ' length is halved the same way: 5 bytes return 2 characters.
      Return Microsoft.VisualBasic.Strings.Mid(text, (start + 1) \ 2, length \ 2)
    End Function

#End Region

#Region " Replace "

    ''' <summary>
    ''' Returns a String in which a specified substring has been replaced with another
    ''' substring a specified number of times.
    ''' </summary>
    ''' <param name="expression">Required. String expression containing substring to replace.</param>
    ''' <param name="find">Required. Substring being searched for. If find is a zero-length string (""), Replace returns a string with no changes.</param>
    ''' <param name="replaceStr">Required. Replacement substring. If replaceStr is a zero-length string (""), Replace returns a string with all occurrences of substring removed. </param>
    ''' <param name="start">Optional. Position within expression where substring search is to begin. If omitted, 1 is assumed. Must be used in conjunction with Count.</param>
    ''' <param name="count">Optional. Number of substring substitutions to perform. If omitted, the default value is –1, which means make all possible substitutions. Must be used in conjunction with start. </param>
    ''' <remarks>Compare can have the following values:
    ''' <para>vbBinaryCompare (Perform a binary comparison) that is case sensitive.</para>
    ''' <para>vbTextCompare (Perform a textual comparison) that is not case sensitive.</para>
    '''If compare is Nothing, an error occurs.
    ''' If omitted, a binary comparison is performed.</remarks>
    ''' <returns>Returns a String in which a specified substring has been replaced with another substring a specified number of times.</returns>
    Public Shared Function Replace(ByVal expression As String, ByVal find As String, ByVal replaceStr As String, Optional ByVal start As Int32 = 1, Optional ByVal count As Int32 = -1, Optional ByVal compare As Microsoft.VisualBasic.CompareMethod = Microsoft.VisualBasic.CompareMethod.Binary) As String
      ' The result begins at start, not at position 1: Replace("abcabc", "a", "x", 3) gives
      ' "cxbc". count -1 replaces every match.
      Return Microsoft.VisualBasic.Strings.Replace(expression, find, replaceStr, start, count, compare)
    End Function

#End Region

#Region " RightB - Obsolete "

    ''' <summary>
    ''' Returns a specified number of characters from the right side of a string.
    ''' </summary>
    ''' <param name="text">Required. String expression from which the rightmost characters based on length are returned.</param>
    ''' <param name="length">Required. Int32 expression. Number of characters to return. If 0, a zero-length string ('&quot;&quot;') is returned. If greater than or equal to the number of characters in String, the entire string is returned.</param>
    ''' <returns>Returns a String containing a specified number of characters from the right side of a string.</returns>
    <Obsolete("A função RightB não é suportada. A função RightB6 se comporta como a função Right, exceto que retorna o comprimento em bytes ao inves de caracteres.")>
    Public Shared Function RightB(ByVal text As String, ByVal length As Integer) As String
      ' Same halving as LeftB: RightB(s, 3) returns only the last character.
      Return Microsoft.VisualBasic.Strings.Right(text, length \ 2)
    End Function

#End Region

#Region " Right "

    ''' <summary>
    ''' Returns a specified number of characters from the right side of a string.
    ''' </summary>
    ''' <param name="str">Required. String expression from which the rightmost characters based on length are returned.</param><param name="len">Required. Int32 expression. Number of characters to return. If 0, a zero-length string ('&quot;&quot;') is returned. If greater than or equal to the number of characters in String, the entire  string is returned.</param><returns>Returns a String containing a specified number of characters from the right side of a string.</returns>
    Public Shared Function Right(ByVal str As String, ByVal len As Int32) As String
      ' A negative len throws ArgumentException.
      Return Microsoft.VisualBasic.Strings.Right(str, len)
    End Function

#End Region

#Region " RSet "

    ''' <summary>
    ''' Right aligns a String within a String variable or clears the variable.
    ''' </summary>
    ''' <param name="var">Required. String variable to be right-aligned.</param>
    ''' <param name="value">Required. String expression to be right-aligned inside of string variable.</param>
    ''' <remarks>RSet differs from LSet if string is shorter than string variable. In this case, LSet left aligns the string-do not add spaces until Right trailing characters are used. In contrast, RSet replaces leading characters by adding spaces from the left. If String is longer than string variable, both LSet and RSet truncate the string to the length of string variable.</remarks>
    Public Shared Sub RSet6(ByRef var As String, ByVal value As Object)
      ' The width is var's current length, 0 when var is Nothing. With var "12345", value "ab"
      ' gives "   ab" and "abcdefg" gives "abcde".
      var = Strings.RSet(CStr(value), If(var Is Nothing, 0, var.Length))
    End Sub

    ''' <summary>
    ''' Right aligns a String within a String variable or clears the variable.
    ''' </summary>
    ''' <param name="var">Required. String variable to be right-aligned.</param>
    ''' <param name="value">Required. String expression to be right-aligned inside of string variable.</param>
    ''' <remarks>RSet differs from LSet if string is shorter than string variable. In this case, LSet left aligns the string-do not add spaces until Right trailing characters are used. In contrast, RSet replaces leading characters by adding spaces from the left. If String is longer than string variable, both LSet and RSet truncate the string to the length of string variable.</remarks>
    Public Shared Sub RSet(ByRef var As String, ByVal value As String)
      ' The String overload goes through RSet6, so both behave alike.
      RSet6(var, value)
    End Sub

#End Region

#Region " RTrim "

    ''' <summary>
    ''' Returns a String containing a copy of a specified string with no trailing spaces.
    ''' </summary>
    ''' <param name="str">Required. Any valid string expression.</param>
    ''' <returns>The String.TrimEnd(Microsoft.VisualBasic.ChrW(32)).</returns>
    Public Shared Function RTrim(ByVal str As String) As String
      ' Only trailing spaces go; tabs stay.
      Return Microsoft.VisualBasic.Strings.RTrim(str)
    End Function

#End Region

#Region " Space "

    ''' <summary>
    ''' Returns a String consisting of the specified number of spaces.
    ''' </summary>
    ''' <param name="spaces">Required. Int32 expression. Number of spaces you want to appear in the String.</param>
    ''' <returns>Returns a String consisting of the specified number of spaces.</returns>
    Public Shared Function Space(ByVal spaces As Int32) As String
      ' A negative count throws ArgumentException.
      Return Microsoft.VisualBasic.Strings.Space(spaces)
    End Function

#End Region

#Region " Split "

    ''' <summary>
    ''' Returns a zero-based, one-dimensional array containing a specified number of substrings.
    ''' </summary>
    ''' <param name="Expression">Required. String expression containing substrings and delimiters. If expression is a zero-length string (""), Split returns an empty array containing no elements and no data. In this case, the returned array will have both LBound and UBound equal to –1.</param>
    ''' <param name="Delimiter">Optional. String character used to identify substring limits. The delimiter can consist of more than one character. If delimiter is omitted, the space character (" ") is assumed to be the delimiter. If delimiter  is a zero-length string, a single-element array containing the entire expression string is returned.</param>
    ''' <param name="Limit">Optional. Int32 expression. Number of substrings to be returned; if omitted or is a -1, all substrings are returned. </param>
    ''' <param name="Compare">Optional. Numeric value indicating the comparison to use when evaluating substrings.</param>
    ''' <returns>Returns a zero-based, one-dimensional array containing a number of substrings.</returns><remarks>Compare can have the following values:<para> vbBinaryCompare  (Perform a binary comparison) that is case sensitive.</para><para> vbTextCompare  (Perform a textual comparison) that is not case sensitive.</para></remarks>
    Public Shared Function Split(ByVal Expression As String, Optional ByVal Delimiter As String = " ", Optional ByVal Limit As Int32 = -1, Optional ByVal Compare As CompareMethod = CompareMethod.Binary) As String()
      ' Delimiter defaults to one space and Limit to -1, as in VB6; the splitting itself is done
      ' by Split6.
      Return VB6Methods.Split6(Expression, Delimiter, Limit, Compare)
    End Function

#End Region

#End Region

#End Region

  End Class
