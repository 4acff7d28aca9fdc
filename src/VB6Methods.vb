Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' Module members are Shared. ThreadStatic fields hold one value per thread, and the other fields
''' hold one value for the whole process.
''' </summary>
Public Module VB6Methods
    '******************************************************************************
    'Declarations
    'Base number for user-defined error codes (same value as vbObjectError).
    '******************************************************************************
    Public Const VBObjectError6 As Integer = &H80040000

    ''' <summary>
    ''' Set only by ApplicationExit6, just before Application.Exit is called.
    ''' </summary>
    Friend internal_ApplicationIsExiting As Boolean

    ''' <summary>
    ''' ThreadStatic fields start as Nothing on every thread, so Printers6 creates this collection
    ''' on first use in each thread.
    ''' </summary>
    <ThreadStatic()> _
    Friend t_internal_Printers6 As VB6Printers
    ''' <summary>
    ''' This field and the three below are shared by all threads and are created on first use by the
    ''' matching property.
    ''' </summary>
    Private _clipboard6 As VB6Clipboard
    Private _dbEngine6 As DAODBEngine
    Private _forms6 As VB6Forms
    Private _screen6 As VB6Screen

    '******************************************************************************
    'The Dir6 function needs to return file names one at a time.
    '******************************************************************************
    <ThreadStatic()> Private t_dirQueue As Queue(Of String)

    '******************************************************************************
    'The App functions need to return the same object per thread.
    '******************************************************************************
    <ThreadStatic()> Private t_app6 As VB6App
    ''' <summary>
    ''' One instance per thread, created on first use by Licenses6.
    ''' </summary>
    <ThreadStatic()> Private t_licenses6 As VB6Licenses
    ''' <summary>
    ''' One instance per thread, created on first use or replaced through Printer6.
    ''' </summary>
    <ThreadStatic()> Private t_printer6 As VB6Printer

    'Keep track of the last column used for Debug6.Write operations per thread
    Private ReadOnly _debugColumn As New System.Threading.ThreadLocal(Of Integer)(Function() 0)
    '******************************************************************************
    'Month names to parse repositories dates (e.g Jan 31, 2012)
    '******************************************************************************
    Private ReadOnly _monthNames() As String _
         = {"jan", "feb", "mar", "apr", "may", "jun", _
            "jul", "aug", "sep", "oct", "nov", "dec"}
    ''' <summary>
    ''' Month-first form, such as "Jan 31, 2012". Days have one or two digits and years two to four.
    ''' </summary>
    Private ReadOnly _reRepDate1 As New Regex( _
        "^\s*(?<m>Jan|Feb|Mar|Apr|May|Jun|Jul|Aug|Sep|Oct|Nov|Dec)[ ,]+(?<d>\d{1,2})[ ,]+(?<y>\d{2,4})\s*$", _
        RegexOptions.IgnoreCase)
    ''' <summary>
    ''' Day-first form, such as "31 Jan 2012", tried only when the month-first form fails.
    ''' </summary>
    Private ReadOnly _reRepDate2 As New Regex( _
        "^\s*(?<d>\d{1,2})[ ,]+(?<m>Jan|Feb|Mar|Apr|May|Jun|Jul|Aug|Sep|Oct|Nov|Dec)[ ,]+(?<y>\d{2,4})\s*$", _
        RegexOptions.IgnoreCase)

    '******************************************************************************
    '''=============================================================================
    ''' <summary>
    '''    Returns the absolute value of a number, a VB6 numeric literal
    '''    (such as &H12AB, &O755L, or 12.34E-6D), or a numeric string
    '''    representing a number.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be a number, a VB6 numeric literal (such as 15D), or a string
    '''    (such as "-5.7") representing a number. If a string is passed,
    '''    it must be aVB6 Double or be convertible to Double.
    ''' </param>
    ''' 
    ''' <returns>
    '''    The absolute value of a number, a VB6 numeric literal (such 
    '''    as &H12AB, &O755L, or 12.34E-6D), or a string representing 
    '''    a number.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Abs6(ByVal value As VB6Variant) As VB6Variant
        ' Return the absolute value
        Return VB6VariantMethods.CVar6(Abs6(value.Value))
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns the absolute value of a Boolean value.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be a Boolean value.
    ''' </param>
    ''' 
    ''' <returns>
    '''    1 for True, 0 for False.
    ''' </returns>
    ''' 
    ''' <remarks>
    '''    This device is to "desbox" the value.
    '''    We need it being strongly typed to prevent recursive calls.
    ''' </remarks>
    '''=============================================================================
    Public Function Abs6(ByVal value As Boolean) As Integer
        ' CInt(True) is -1, so True gives 1 and False gives 0.
        Return System.Math.Abs(CInt(value))
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns the absolute value of a Decimal value 
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be a Decimal value.
    ''' </param>
    ''' 
    ''' <returns>
    '''    The absolute value of a Decimal value.
    ''' </returns>
    ''' 
    ''' <remarks>
    '''    This device is to "desbox" the value.
    '''    We need it being strongly typed to prevent recursive calls.
    ''' </remarks>
    '''=============================================================================
    Public Function Abs6(ByVal value As Decimal) As Decimal
        Return System.Math.Abs(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns the absolute value of a Double value.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be a Double value.
    ''' </param>
    ''' 
    ''' <returns>
    '''    The absolute value of a Double value.
    ''' </returns>
    ''' 
    ''' <remarks>
    '''    This device is to "desbox" the value.
    '''    We need it being strongly typed to prevent recursive calls.
    ''' </remarks>
    '''=============================================================================
    Public Function Abs6(ByVal value As Double) As Double
        Return System.Math.Abs(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns the absolute value of an Int16 value.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be an Int16 number.
    ''' </param>
    ''' 
    ''' <returns>
    '''    The absolute value of an Int16 number.
    ''' </returns>
    ''' 
    ''' <remarks>
    '''    This device is to "desbox" the value.
    '''    We need it being strongly typed to prevent recursive calls.
    ''' </remarks>
    '''=============================================================================
    Public Function Abs6(ByVal value As Int16) As Int16
        ' Math.Abs throws OverflowException for Int16.MinValue, whose positive value does not fit.
        Return System.Math.Abs(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns the absolute value of an Int32 Integer value.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be an Int32 Integer number.
    ''' </param>
    ''' 
    ''' <returns>
    '''    The absolute value of an Int32 Integer number.
    ''' </returns>
    ''' 
    ''' <remarks>
    '''    This device is to "desbox" the value.
    '''    We need it being strongly typed to prevent recursive calls.
    ''' </remarks>
    '''=============================================================================
    Public Function Abs6(ByVal value As Int32) As Int32
        ' Int32.MinValue throws OverflowException.
        Return System.Math.Abs(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns the absolute value of an Int64 Long value.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be an Int64 Long number.
    ''' </param>
    ''' 
    ''' <returns>
    '''    The absolute value of an Int64 Long number.
    ''' </returns>
    ''' 
    ''' <remarks>
    '''    This device is to "desbox" the value.
    '''    We need it being strongly typed to prevent recursive calls.
    ''' </remarks>
    '''=============================================================================
    Public Function Abs6(ByVal value As Int64) As Int64
        ' Int64.MinValue throws OverflowException.
        Return System.Math.Abs(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns the absolute value for the given object it value is a
    '''    double value or a decimal value
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be object value.
    ''' </param>
    ''' 
    ''' <returns>
    '''    Returns the absolute value for the given object.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Abs6(ByVal value As Object) As Object
        'If given value is decimal it returns absolute value of decimal 
        If TypeOf value Is Decimal Then
            ' A boxed Decimal keeps its precision. Every other type below goes through Double, so
            ' an Int32 comes back as a Double.
            Return Abs6(CDec(value))
        Else
            'If given value is null Raise invalid user of null error
            If VB6VariantMethods.IsNull6(value) Then
                ' Null raises InvalidUseOfNull before any conversion is attempted.
                VB6Errors.InvalidUseOfNull(Nothing)
            End If

            'Get the value from the VB6Variant if given value is VB6Variant
            value = VB6VariantMethods.GetVB6VariantValue(value)

            ' Cast to the specific type and call the generic (strongly-typed) method
            Return Abs6(CDbl(value))
        End If
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns the absolute value of an SByte value.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be an SByte number.
    ''' </param>
    ''' 
    ''' <returns>
    '''    The absolute value of an SByte number.
    ''' </returns>
    ''' 
    ''' <remarks>
    '''    This device is to "desbox" the value.
    '''    We need it being strongly typed to prevent recursive calls.
    ''' </remarks>
    '''=============================================================================
    Public Function Abs6(ByVal value As SByte) As SByte
        ' -128 throws OverflowException.
        Return System.Math.Abs(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns the absolute value of a Single value.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be a Single number.
    ''' </param>
    ''' 
    ''' <returns>
    '''    The absolute value of an Single number.
    ''' </returns>
    ''' 
    ''' <remarks>
    '''    This device is to "desbox" the value.
    '''    We need it being strongly typed to prevent recursive calls.
    ''' </remarks>
    '''=============================================================================
    Public Function Abs6(ByVal value As Single) As Single
        Return System.Math.Abs(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns the absolute value of a number from a string and
    '''    raises an error if it can not be converted.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be a number as a string
    ''' </param>
    ''' 
    ''' <returns>
    '''    The absolute value of a number from a string.
    ''' </returns>
    ''' 
    ''' <remarks>
    '''    This function raises an exception if the given value is nonnumeric.
    ''' </remarks>
    '''=============================================================================
    Public Function Abs6(ByVal value As String) As Double
        ' The string is parsed under the current culture. Non-numeric text throws
        ' InvalidCastException.
        Return System.Math.Abs(CDbl(value))
    End Function

    '******************************************************************************
    '
    '******************************************************************************
    Public Sub AppActivate6(ByVal processID As Integer, _
                            Optional ByVal wait As Boolean = False)

        If wait Then
            ' The method waits only when the target process is not already in the foreground.
            If APIWrappers.GetForegroundProcessID() <> processID Then
                APIWrappers.WaitUntilInputFocus()
            End If
        End If

        ' The process ID is handed to AppActivate after any wait.
        Call AppActivate(processID)
    End Sub

    '******************************************************************************
    '
    '******************************************************************************
    Public Sub AppActivate6(ByVal titleOrProcessID As Object, _
                            Optional ByVal wait As Boolean = False)

        ' Numeric text such as "1234" is taken as a process ID, so a window whose title is only
        ' digits cannot be activated by title here.
        If IsNumeric(titleOrProcessID) Then
            'AppActivate processID
            AppActivate6(CInt(titleOrProcessID), wait)
        Else
            'AppActivate title
            AppActivate6(VB6Support.FixNullString0(titleOrProcessID), wait)
        End If
    End Sub

    '*****************************************************************************
    '
    '*****************************************************************************
    Public Sub AppActivate6(ByVal title As String, _
                            Optional ByVal wait As Boolean = False)

        ' When wait is True, the title overload always waits, with no foreground check.
        If wait Then
            APIWrappers.WaitUntilInputFocus()
        End If

        Call AppActivate(title)
    End Sub

    '*****************************************************************************
    '
    '*****************************************************************************
    Public Sub ApplicationExit6()
        ' The ExitApplication needs this variable
        internal_ApplicationIsExiting = True
        ' ExitApplication
        System.Windows.Forms.Application.Exit()
    End Sub

    '=============================================================================
    ''' <summary>
    '''    Returns a variant containing an array. 
    ''' </summary>
    ''' 
    ''' <param name="args">
    '''   Each argument in the arglist value is assigned to an element of the
    '''   array. You can specify an empty array by using only the array name,
    '''   followed by empty parentheses. If you don't pass in any arguments,
    '''   an array of zero length is created.
    ''' </param>
    ''' 
    ''' <returns>Returns a variant containing an array.</returns>
    ''' 
    '''=============================================================================
    Public Function Array6(ByVal ParamArray args() As Object) As Object

        ' The ParamArray array itself is returned. No arguments give a zero-length array, and a
        ' single Object() argument is returned as that same array.
        Return args
    End Function

    '******************************************************************************
    ' CBool6
    '******************************************************************************
    Public Function CBool6(ByVal value As Object) As Boolean
        ' Surrounding spaces are removed first, so " True " converts.
        value = TrimString0(value)

        'If null then raise invalid use of null
        If VB6VariantMethods.IsNull6(value) Then
            VB6Errors.InvalidUseOfNull(Nothing)
        End If

        'Get the value from the VB6Variant if given value is VB6Variant
        value = VB6SpecialMethods.GetDefaultMember6(Of Boolean)(value)

        'Unbox it and check whether it is VB6Variant
        If TypeOf value Is VB6Variant Then
            ' Variant contents go through CBool6 again and get the same trimming and null check.
            Return CBool6(DirectCast(value, VB6Variant).Value)
        Else
            ' For strings, CBool accepts "True", "False" and numeric text, and any nonzero number
            ' is True.
            Return CBool(value)
        End If
    End Function

    '******************************************************************************
    ' CByte6
    '******************************************************************************
    Public Function CByte6(ByVal value As Object) As Byte
        ' CByte throws OverflowException outside 0 to 255 and rounds halves to even.
        Return CByte(TrimString0(value))
    End Function

    '******************************************************************************
    ' CDate6
    '******************************************************************************
    Public Function CDate6(ByVal value As Object) As DateTime
        Dim dReturn As DateTime
        Dim sTest As String
        'Check is value is nothing or not
        If value Is Nothing Then
            ' Nothing goes straight to CDate, which yields the default Date instead of raising an
            ' error.
            Return CDate(value)
        End If
        'Get the value from the VB6Variant if given value is VB6Variant
        value = VB6SpecialMethods.GetDefaultMember6(Of DateTime)(value)

        'If the given value is Date then return directly
        If IsDate(value) Then
            ' The current culture is tried first. Every rewrite below runs only when this plain
            ' parse fails, so a string that is already valid keeps its culture's reading.
            Return CDate(value)

        End If
        'check is in MMM dd, yyyy formate
        If TypeOf value Is String Then

            ' Month-name forms such as "Jan 31, 2012" or "31 Jan 2012" are tried before the dot
            ' rewrite.
            If IsDateWithMonthNames(value, dReturn) Then
                Return dReturn
            End If
            ' A time written with dots is rewritten with colons; for example, "31/01/2012 10.30"
            ' becomes "31/01/2012 10:30".
            sTest = ReplaceDots(value)
            If sTest IsNot Nothing Then
                If IsDate(sTest) Then
                    Return CDate(sTest)
                End If
                ' When the rewritten text is still not a date, it replaces value, so the day/month
                ' and year-first attempts below work on the colon form.
                value = sTest
            End If
        End If

        ' Swaps the first two numbers; for example, "01/31/2012 10:30" becomes "31/01/2012 10:30"
        ' and is parsed again under the current culture.
        sTest = ReverseDayMonth(value)
        If sTest IsNot Nothing Then
            If IsDate(sTest) Then
                Return CDate(sTest)
            End If
        End If

        'Try reversing the given values based on year.
        sTest = ReverseYearMonthDay(value)

        If sTest IsNot Nothing Then
            If IsDate(sTest) Then
                Return CDate(sTest)
            End If
        End If

        'Check is numeric
        If IsNumeric(value) Then

            'Add double value to starting date in .NET
            Return New DateTime(599264352000000000).AddDays(CDbl(value))
        Else
            'Raise error as mis-match
            VB6Errors.TypeMismatch(Nothing)

            'Return the starting date
            Return New DateTime(599264352000000000)
        End If
    End Function

    '******************************************************************************
    ' CDbl6
    '******************************************************************************
    Public Function CDbl6(ByVal value As Object) As Double
        'Trim the value
        value = TrimString0(value)

        'Cast to the specific type and call the generic (strongly-typed) method
        If TypeOf value Is VB6Variant Then
            ' An Empty variant gives Return Nothing, which is 0 for Double.
            With DirectCast(value, VB6Variant)
                If .IsEmpty Then
                    Return Nothing
                ' Object variants are resolved through their default member and converted again. A
                ' variant holding a Nothing object raises NullReference first.
                ElseIf .VarType = VariantType.Object Then
                    If .Value Is Nothing Then VB6Errors.NullReference(Nothing)
                    Return CDbl6(VB6SpecialMethods.GetDefaultMember6(.Value))
                Else
                    ' Other variants are unwrapped and trimmed again, because the inner value may
                    ' be a padded string.
                    value = TrimString0(.Value)
                End If
            End With
        End If

        'Convert to double
        If TypeOf value Is Date Then
            ' Dates are converted by DateToDouble6 rather than CDbl.
            Return VB6Support.DateToDouble6(value)
        ElseIf IsNumeric6_Optimized(value) Then
            'Return the double value.
            Return CDbl(value)
        Else
            ' Runtime exception. Wrong value passed in
            If VB6VariantMethods.IsNull6(value) Then
                ' Null raises InvalidUseOfNull, and anything else non-numeric raises TypeMismatch.
                VB6Errors.InvalidUseOfNull(Nothing)
            Else
                VB6Errors.TypeMismatch(Nothing)
            End If
            ' 0 is returned only when the raise calls return normally.
            Return 0
        End If
    End Function

    '******************************************************************************
    ' CDec6
    '******************************************************************************
    Public Function CDec6(ByVal value As Object) As Decimal
        value = TrimString0(value)

        ' Cast to the specific type and call the generic (strongly-typed) method
        If TypeOf value Is VB6Variant Then
            With DirectCast(value, VB6Variant)
                If .IsEmpty Then
                    ' Return Nothing gives 0D for an Empty variant.
                    Return Nothing
                ElseIf .VarType <> VariantType.Object Then
                    ' Non-object variants are converted again with their inner value, so trimming
                    ' and the null checks apply to it as well.
                    Return CDec6(.Value)
                Else
                    If .Value Is Nothing Then VB6Errors.NullReference(Nothing)
                    Return CDec6(VB6SpecialMethods.GetDefaultMember6(.Value))
                End If
            End With
        ElseIf TypeOf value Is Date Then
            ' A date becomes a Double first and is then widened to Decimal.
            Return VB6Support.DateToDouble6(value)
        ElseIf IsNumeric6_Optimized(value) Then
            ' value may already have been replaced by the text of a fixed string or string builder
            ' in IsNumeric6_Optimized.
            Return CDec(value)
        Else
            If VB6VariantMethods.IsNull6(value) Then
                VB6Errors.InvalidUseOfNull(Nothing)
            Else
                VB6Errors.TypeMismatch(Nothing)
            End If
            Return 0
        End If
    End Function

    '******************************************************************************
    'Returns a value from the list based on which item is passed in as index
    '******************************************************************************
    Public Function Choose6(ByVal index As Integer, _
                            ByVal ParamArray values() As Object) As Object
        ' Each value is replaced in place. When the caller passes an array instead of separate
        ' values, that caller's array is changed.
        For index1 As Integer = 0 To values.Length - 1 Step 1

            values(index1) = VB6SpecialMethods.GetDefaultMember6(values(index1))

        Next
        Return Functions.Choose(index, values)
    End Function

    '******************************************************************************
    ' CInt6
    '******************************************************************************
    Public Function CInt6(ByVal value As Object) As Int32
        ' CInt rounds halves to even, so "2.5" gives 2 and "3.5" gives 4.
        Return CInt(TrimString0(value))
    End Function

    '******************************************************************************
    ' Replaces '\r' not followed by '\n' with '\r\n'.
    '******************************************************************************
    Private Function ConvertCR(ByVal text As String) As String
        Return Regex.Replace(text, "\r(?!\n)", ControlChars.CrLf)
    End Function

    '******************************************************************************
    ' CreateObject6
    '******************************************************************************
    Public Function CreateObject6(ByVal progId As Object, _
                                  Optional ByVal serverName As String = "") As Object
        ' Nothing or variant ProgIDs are turned into a string before the string overload is
        ' called.
        Return CreateObject6(VB6Support.FixNullString0(progId), serverName)
    End Function

    '******************************************************************************
    ' CreateObject6
    '******************************************************************************
    Public Function CreateObject6(ByVal progId As String, _
                                  Optional ByVal serverName As String = "") As Object
        ' The local ProgID lookup is used only without a server name. Remote requests always go to
        ' CreateObject.
        If String.IsNullOrEmpty(serverName) Then
            ' The client assembly is parsed before every lookup so that TypesWithProgID is filled.
            Call VB6Utils.ParseClientAssembly()
            Dim createType As Type = Nothing
            If VB6Utils.TypesWithProgID.TryGetValue(progId, createType) Then
                ' A type registered under the ProgID is created through its parameterless
                ' constructor, without COM.
                Return Activator.CreateInstance(createType)
            End If
        End If
        ' Unknown ProgIDs, and all remote requests, fall back to COM CreateObject.
        Return CreateObject(progId, serverName)
    End Function

    '******************************************************************************
    ' CShort6
    '******************************************************************************
    Public Function CShort6(ByVal value As Object) As Int16
        ' CShort rounds halves to even and throws OverflowException outside the Int16 range.
        Return CShort(TrimString0(value))
    End Function

    '******************************************************************************
    ' CSng6
    '******************************************************************************
    Public Function CSng6(ByVal value As Object) As Single
        ' The value is trimmed like the other C*6 conversions before it is parsed.
        Return CSng(TrimString0(value))
    End Function

    '******************************************************************************
    ' CStr6
    '******************************************************************************
    Public Function CStr6(ByVal value As Object) As String
        'Check for null or if value is empty 
        If (value Is Nothing) OrElse VB6VariantMethods.IsEmpty6(value) Then
            ' Nothing and Empty both give "" instead of raising an error.
            Return ""

            'Check is value is Null then Raise invalid use of null
        ElseIf VB6VariantMethods.IsNull6(value) Then
            ' Null raises InvalidUseOfNull, and Nothing is returned only when the raise returns
            ' normally.
            VB6Errors.InvalidUseOfNull(Nothing)
            Return Nothing

            'Check if given value is VB6Variant then return value
        ElseIf TypeOf value Is VB6Variant Then
            Return CStr6(DirectCast(value, VB6Variant).Value)

        ElseIf TypeOf value Is String OrElse TypeOf value Is Char Then
            ' Strings and characters are returned as text without trimming, unlike in the numeric conversions.
            Return value.ToString()
            'Check is given value is byte() array 
        ElseIf TypeOf value Is Byte() Then
            'Trimming unwanted rightend buffers at end of byte array 
            Return VB6Support.ByteArrayToString6(DirectCast(value, Byte()))
        End If

        ' Other values go through Str6, which raises TypeMismatch when a value is neither numeric
        ' nor a date. The leading space Str reserves for the sign is dropped, so CStr6(5) gives "5".
        Return LTrim(Str6(value))
    End Function

    '******************************************************************************
    ' Create a variant of VT_ERROR
    '******************************************************************************
    Public Function CVErr6(ByVal errNumber As Integer) As Object
        ' this is non-boxed variant that just happens to have a value of .Value = ErrorNumber. This
        ' allows optional parameters of type Object to detect if the value was passed or not
        Return New VB6Variant(errNumber, VariantType.Error)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Writes an optional list of items to the Immediate window of Visual Basic for debugging.
    ''' </summary>
    ''' 
    ''' <param name="args">
    '''    Optional. List of one or more (delimited by commas (,)) expressions
    '''    to write to the Immediate window.
    '''    If omitted, a blank line is printed.
    ''' </param>
    ''' 
    ''' <remarks>
    '''    When used in the design environment, the Debug object's Print method is
    '''    used to print information to the Immediate window.
    ''' </remarks>
    '''=============================================================================
    Public Sub DebugPrint6(ByVal ParamArray args As Object())

        ' Loop through all arguments.
        For index As Integer = 0 To args.Length - 1 Step 1

            ' Get the value the user wants to print.
            Dim value As Object = args(index)

            ' Print value
            Dim tabCount As Integer = 0
            ' Build the string value that we need to write to the Immediate window.
            Dim stringToWrite As String = _
               VB6Utils.PrepareValueForPrint(tabCount, value)
            ' A tabCount of zero means plain text. Any other value means the prepared string is
            ' replaced by padding spaces.
            If tabCount <> 0 Then
                ' A negative count moves to the next multiple of 8. At column 13 this writes 3
                ' spaces to reach 16, and at column 16 it writes a full 8.
                If tabCount < 0 Then
                    ' Negative tabCount indicates Tab.
                    stringToWrite = New String(" "c, 8 - (_debugColumn.Value Mod 8))
                ElseIf tabCount > _debugColumn.Value Then
                    stringToWrite = _
                        New String(" "c, tabCount - _debugColumn.Value)
                End If
            End If

            ' No line ending is added here, so the output breaks lines only where the text
            ' contains one.
            Trace.Write(stringToWrite)

            ' Column tracking: text without a line feed extends the current line, and otherwise
            ' only the text after the last line feed counts. Example: at column 3, writing "ab" &
            ' vbLf & "cde" leaves the column at 6 - 2 - 1 = 3.
            Dim lastLineIndex As Integer = stringToWrite.LastIndexOf(ControlChars.Lf)
            If lastLineIndex < 0 Then
                _debugColumn.Value += stringToWrite.Length
            Else
                _debugColumn.Value = stringToWrite.Length - lastLineIndex - 1
            End If
        Next
    End Sub

    '=============================================================================
    ''' <summary>
    '''    Writes an optional list of items to the Immediate window of Visual Basic for debugging.
    ''' </summary>
    ''' 
    ''' <param name="args">
    '''    Optional. List of one or more (delimited by commas (,)) expressions
    '''    to write to the Immediate window.
    '''    If omitted, a blank line is printed.
    ''' </param>
    ''' 
    ''' <remarks>
    '''    When used in the design environment, the Debug object's Print method is
    '''    used to print information to the Immediate window.
    ''' </remarks>
    ''' 
    '''=============================================================================
    Public Sub DebugPrintLine6(ByVal ParamArray args As Object())

        ' for the empty parameters case.
        DebugPrint6(args)
        ' The last character written is a line feed, so the column resets to 2 - 1 - 1 = 0. With
        ' no arguments, the first call prints nothing and only the line break is written.
        DebugPrint6(vbCrLf)
    End Sub

    '******************************************************************************
    ' The Dir6 method will 'simulate' the DIR behaviour when '.' or '..' are 
    ' encountered.
    '******************************************************************************
    Public Function Dir6() As String
        ' If we have volumes to dequeue, do that.
        If t_dirQueue IsNot Nothing AndAlso t_dirQueue.Count > 0 Then
            ' Entries queued by Dir6(path, attributes) are handed out before the runtime Dir is
            ' asked again. The order is therefore ".", "..", then the first real match, then later
            ' matches.
            Return t_dirQueue.Dequeue()
            ' Otherwise, we have no pending volumes so return the next file.
        Else
            ' Dir() with no arguments continues the search started by the last Dir(path) call.
            Return Functions.FixNullString(Dir())
        End If
    End Function

    '******************************************************************************
    '
    '******************************************************************************
    Public Function Dir6(ByVal objPathName As Object, _
                         Optional ByVal attributes As FileAttribute = _
                         FileAttribute.Normal) As String
        'Get the value from the VB6Variant if given value is VB6Variant
        objPathName = VB6SpecialMethods.GetDefaultMember6(objPathName)

        Dim sPathName As String = VB6Support.FixNullString0(objPathName)
        ' The real search starts before the queue is replaced, so later Dir6() calls continue this
        ' search.
        Dim sSingle As String = Functions.FixNullString(Dir(sPathName, attributes))

        ' Initialize queue of "pseudo files" . and ..
        t_dirQueue = New Queue(Of String)()

        ' The file part is taken from the original path before sPathName is cut down to its
        ' directory.
        Dim fileName As String = System.IO.Path.GetFileName(sPathName)

        ' Ensure we have a directory name with no wildcards
        If Not String.IsNullOrEmpty(sPathName) Then
            ' GetDirectoryName drops the last segment, so "C:\data\*.*" becomes "C:\data". For a
            ' drive root such as "C:\" it returns Nothing, which is handled below.
            sPathName = System.IO.Path.GetDirectoryName(sPathName)
        End If

        If sPathName Is Nothing Then
            sPathName = String.Empty
        End If

        ' Ensure we have a fully qualified path
        If sPathName.Length > 0 Then
            ' A relative directory is resolved against the current directory. An empty path is
            ' left alone because GetFullPath rejects empty strings.
            sPathName = System.IO.Path.GetFullPath(sPathName)
        End If

        ' Check if the '.'(singleDot) and '..'(doubleDot) results are expected or not.
        ' If not expected simply return non-directory values.

        If 0 = (attributes And FileAttribute.Directory) OrElse _
        Not System.IO.Directory.Exists(sPathName) OrElse _
        System.Text.RegularExpressions.Regex.IsMatch(sPathName, "^\p{L}:\\?$") OrElse _
        (Not String.IsNullOrEmpty(fileName) AndAlso (Not System.Text.RegularExpressions.Regex.IsMatch(fileName, "^\*\.+\*?$"))) Then

            ' "." and ".." are added only when directories were requested, the directory exists,
            ' it is not a drive root, and the pattern is empty or is a star, dots and an optional
            ' star, such as "*.*" or "*.". In every other case the queue stays empty and Dir6()
            ' falls through to the runtime Dir.
            Return sSingle
        End If

        'Enqueue the prev and current folders "..", "." only for folder enumeration
        t_dirQueue.Enqueue("..")
        ' The first real match is queued after ".." so it is not lost by returning "." first.
        t_dirQueue.Enqueue(sSingle)

        ' Singe dot is expected so, return
        Return "."
    End Function

    '******************************************************************************
    ' 
    '******************************************************************************
    Public Function DoEvents6() As Integer
        ' Pending window messages are processed here, so event handlers can run before this call
        ' returns.
        Call System.Windows.Forms.Application.DoEvents()
        ' Returns the number of entries in Forms6.
        If Forms6 IsNot Nothing Then
            Return Forms6.Count
        Else
            Return 0
        End If
    End Function

    '******************************************************************************
    '
    '******************************************************************************
    Public Function DoEvents6(ByVal milliseconds As Int32) As Integer
        ' Sleeps first and processes messages afterwards. A value of 0 only yields the time slice,
        ' -1 blocks forever, and other negative values throw ArgumentOutOfRangeException.
        Call System.Threading.Thread.Sleep(milliseconds)
        Return DoEvents6()
    End Function

    '******************************************************************************
    ' FileDateTime6
    '******************************************************************************
    Public Function FileDateTime6(ByVal pathName As Object) As DateTime
        Return FileDateTime6(VB6Support.FixNullString0(pathName))
    End Function

    '******************************************************************************
    ' FileDateTime6
    '******************************************************************************
    Public Function FileDateTime6(ByVal pathName As String) As DateTime
        'We implement the VB6 behavior that the 'file' can also be a directory (whereas .NET
        'only returns the creation date on directory objects.
        If Not System.IO.Directory.Exists(pathName) Then
            ' Files, and paths that do not exist, go to FileDateTime, which reports the last write
            ' time.
            Return FileDateTime(pathName)
        Else
            Return System.IO.Directory.GetCreationTime(pathName)
        End If

    End Function

    '******************************************************************************
    ' Format6
    '******************************************************************************
    Public Function Format6(ByVal expression As Object, _
                            Optional ByVal style As String = Nothing, _
                            Optional ByVal firstDayOfWeek As Int32 = 0, _
                            Optional ByVal firstWeekOfYear As Int32 = 0) As String
        ' Check if Expression is Null
        If VB6VariantMethods.IsNull6(expression) Then
            'Optimized way of assigning null value
            expression = DBNull.Value
            'Check if expression is Empty
        ElseIf VB6VariantMethods.IsEmpty6(expression) Then
            'Assign empty string
            expression = String.Empty
        Else
            'Get the value from the VB6Variant if given value is VB6Variant
            expression = VB6SpecialMethods.GetDefaultMember6(expression)
        End If

        'Returns the string value
        Return VB6Support.FixNullString6(SupportMethods.Format( _
            expression, style, CType(firstDayOfWeek, Microsoft.VisualBasic.FirstDayOfWeek), _
            CType(firstWeekOfYear, Microsoft.VisualBasic.FirstWeekOfYear)))
    End Function

    '******************************************************************************
    ' Runtime methods
    '******************************************************************************
    Public Function IIf6(ByVal expression As Boolean, _
                         ByVal trueValue As Object, _
                         ByVal falseValue As Object) As Object

        'Get the default member of the selected value
        If expression Then
            ' Both arguments were already evaluated by the caller. Only the chosen one is resolved
            ' to its default member.
            Return VB6SpecialMethods.GetDefaultMember6(trueValue)
        Else
            Return VB6SpecialMethods.GetDefaultMember6(falseValue)
        End If
    End Function

    '******************************************************************************
    '
    '******************************************************************************
    Public Function InputBox6(ByVal prompt As String, _
                              Optional ByVal title As String = Nothing, _
                              Optional ByVal defaultResponse As String = "", _
                              Optional ByVal xpos As Int32 = -1, _
                              Optional ByVal ypos As Int32 = -1) As String
        ' Only Nothing is replaced by the application title; an empty title stays empty.
        If title Is Nothing Then
            title = My.Application.Info.Title
        End If

        Try
            ' Set inside Try, so the Finally below always clears it, even when InputBox throws.
            VB6Support.IsMsgBoxActive = True
            ' Lone carriage returns in the prompt become CR LF pairs, and existing pairs are not
            ' doubled.
            prompt = ConvertCR(prompt)
            ' Both coordinates must be zero or more to place the dialog. A single negative value
            ' falls back to the default position.
            If xpos >= 0 AndAlso ypos >= 0 Then
                ' The coordinates arrive in twips and are converted to pixels for InputBox.
                Dim p As Point = VB6Utils.TwipsToPixelPoint(xpos, ypos)
                Return InputBox(prompt, title, defaultResponse, p.X, p.Y)
            Else
                Return InputBox(prompt, title, defaultResponse)

            End If
        Finally
            VB6Support.IsMsgBoxActive = False
        End Try
    End Function

    '******************************************************************************
    ' IsArray6
    '******************************************************************************
    Public Function IsArray6(ByVal value As VB6Variant) As Boolean
        Return value.IsArray
    End Function

    '******************************************************************************
    ' IsArray6
    '******************************************************************************
    Public Function IsArray6(ByVal value As Object) As Boolean

        ' IVB6Array is checked before unwrapping because those arrays do not derive from
        ' System.Array.
        If value IsNot Nothing AndAlso TypeOf value Is IVB6Array Then
            Return True
        End If

        'Get the value from the variant if the given value is variant
        value = VB6VariantMethods.GetVB6VariantValue(value)

        ' We need to use are CLR Information library here because 
        ' engineered arrays do not directly inherit form system.array
        Return Information.IsArray(value)
    End Function

    '******************************************************************************
    '
    '******************************************************************************
    Public Function IsArray6(Of T)(ByVal array As T()) As Boolean

        'If array is generic type of array then the array is definitely any dimensional array
        Return True
    End Function

    '******************************************************************************
    '
    '******************************************************************************
    Public Function IsArray6(Of T)(ByVal array As T(,)) As Boolean

        'If array is generic type of array then the array is definitely any dimensional array
        Return True
    End Function

    '******************************************************************************
    '
    '******************************************************************************
    Public Function IsArray6(Of T)(ByVal array As T(,,)) As Boolean

        'If array is generic type of array then the array is definitely any dimensional array
        Return True
    End Function

    '******************************************************************************
    ' IsDate6
    '******************************************************************************
    Public Function IsDate6(ByVal value As Object) As Boolean
        Dim retValue As Boolean
        Dim sTest As String

        ' Unlike CDate6, which converts Nothing, IsDate6 reports Nothing as not a date.
        If value Is Nothing Then
            Return False

        ElseIf TypeOf value Is VB6Variant AndAlso DirectCast(value, VB6Variant).IsEmpty = True Then
            'Empty is not a Date object.
            Return False
        End If

        ' The same sequence of attempts as CDate6 follows, so any string CDate6 accepts through a
        ' rewrite also makes IsDate6 return True.
        value = VB6SpecialMethods.GetDefaultMember6(Of DateTime)(value)
        'First do the parse under the current culture (aka Regional Settings in VB6).
        If IsDate(value) Then
            Return True
        End If

        'May be under the invariant culture.
        'Try parsing by changing some common date separators in the string.
        If TypeOf value Is String Then
            ' This is only a target for the ByRef result, and its value is discarded. Only the
            ' success flag matters here.
            Dim strTest As New DateTime(599264352000000000)
            If IsDateWithMonthNames(value, strTest) Then
                Return True
            End If
            sTest = ReplaceDots(value)
            If sTest IsNot Nothing Then
                If IsDate(sTest) Then
                    Return True
                End If
                ' Later attempts work on the colon form, as in CDate6.
                value = sTest
            End If
        End If

        'Try reversing the given values based on day and month
        sTest = ReverseDayMonth(value)
        If sTest IsNot Nothing Then
            If IsDate(sTest) Then
                Return True
            End If
        End If

        'Try reversing the given values based on year.
        sTest = ReverseYearMonthDay(value)

        If sTest IsNot Nothing Then
            ' The year-first rewrite is the last attempt, and its result is the answer.
            retValue = IsDate(sTest)
        Else
            retValue = False
        End If

        Return retValue
    End Function
    ''' <summary>
    ''' Parses "Mon d, yyyy" or "d Mon yyyy" with any run of spaces or commas between the parts. The
    ''' month is matched without regard to case.
    ''' </summary>
    Private Function IsDateWithMonthNames(ByVal value As Object, _
                             Optional ByRef dateValue As DateTime = #12/30/1899#) As Boolean
        Dim sValue As String = Functions.FixNullString(value)
        Dim match As Match = _reRepDate1.Match(sValue)

        If Not match.Success Then
            match = _reRepDate2.Match(sValue)
        End If
        If Not match.Success Then
            Return False
        End If

        Dim d As Int32 = CInt(match.Groups("d").Value)
        ' The matched name is lowercased and looked up in _monthNames, and its position + 1 gives
        ' the month. The regex alternatives must stay in step with that array, or IndexOf returns
        ' -1 and the month becomes 0.
        Dim m As Int32 = Array.IndexOf(_monthNames, match.Groups("m").Value.ToLower()) + 1
        Dim y As Int32 = CInt(match.Groups("y").Value)
        ' Two-digit years pivot here: 0 to 29 means 2000 to 2029 and 30 to 99 means 1900 to 1999,
        ' so "Jan 5, 29" is 2029 and "Jan 5, 30" is 1930. Years of three or four digits are used
        ' as written.
        If y >= 0 AndAlso y <= 29 Then
            y += 2000
        ElseIf y >= 30 AndAlso y <= 99 Then
            y += 1900
        End If
        ' A day the month does not have, such as 30 with Feb, is not a date.
        If y < 1 OrElse d < 1 OrElse d > DateTime.DaysInMonth(y, m) Then
            Return False
        End If
        dateValue = New DateTime(y, m, d)
        Return True
    End Function

    '******************************************************************************
    ' IsError6
    '******************************************************************************
    Public Function IsError6(ByVal value As Object) As Boolean
        'Check is it VB6Variant and also is variant holded error
        If TypeOf value Is VB6Variant Then
            With DirectCast(value, VB6Variant)
                ' An error variant is an error whatever value it holds.
                If .IsError Then
                    Return True
                End If

                'get the value from variant
                value = .Value
            End With
        End If

        ' The VB6 spec. says that numbers & dates cannot be errors, and that 
        ' only objects are considered errors.
        Return Information.IsError(value)
    End Function

    '******************************************************************************
    ' IsNothing6
    '******************************************************************************
    Public Function IsNothing6(ByVal value As Object) As Boolean
        'Get the value from the VB6Variant if given value is VB6Variant
        value = VB6VariantMethods.GetVB6VariantValue(value)

        ' A variant that holds Nothing counts as Nothing.
        Return Information.IsNothing(value)
    End Function

    '******************************************************************************
    ' IsNumeric6
    '******************************************************************************
    Public Function IsNumeric6(ByVal value As Object) As Boolean
        ' Trimmed first, so "  42 " counts as numeric.
        value = TrimString0(value)

        'An Empty variant is considered numeric
        If TypeOf value Is VB6Variant Then
            If DirectCast(value, VB6Variant).IsEmpty Then
                ' An Empty variant counts as numeric, which matches CDbl6 converting Empty to 0.
                Return True
            End If
        End If

        'Get the value from the VB6Variant if given value is VB6Variant
        value = VB6VariantMethods.GetVB6VariantValue(value)

        'Check for is numeric
        Return IsNumeric(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Variant to string conversion. Optimization when we have the 
    '''    three known types, the known FixedString instances types and the possibility to check it. 
    ''' </summary>
    ''' <param name="value">The variable that contains the "string" value</param>
    ''' <returns>Boolean that represents if a value can be considered a number
    '''    type (Decimal, Double, Long, Int, Short, Byte, Boolean) or not  </returns>
    '''=============================================================================
    Private Function IsNumeric6_Optimized(ByRef value As Object) As Boolean

        ' value is ByRef, so the caller's variable is replaced by the inner string. CDbl6 and
        ' CDec6 then convert that string.
        If TypeOf value Is IVB6FixedString Then
            'value contains a VB6 Fixed String so we can get the internal value trimmed
            value = DirectCast(value, IVB6FixedString).Value
        ElseIf TypeOf value Is AutoStringBuilder Then
            'value is string builder so convert it to string
            value = value.ToString()
        End If

        'Check for value is numeric
        Return IsNumeric(value)
    End Function

    '******************************************************************************
    'Returns the number of members in the AutoStringBuilder buffer
    '******************************************************************************
    Public Function Len6(ByVal value As AutoStringBuilder) As Integer
        ' Get the Length of the value
        ' Buffer object holds the value for string builder
        Return value.Buffer.Length
    End Function
    ''' <summary>
    ''' Counts the characters of the fixed string's Value.
    ''' </summary>
    Public Function Len6(ByVal value As VB6FixedString) As Integer
        ' Get the Length of the value
        ' Value object holds the value for string builder
        Return value.Value.Length

    End Function
    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of a string,
    '''    the number of elements in an array, or the length of the
    '''    Public type.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be the name of any variable data type except a variable 
    '''    of a user-defined type.
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a string,
    '''    the number of elements in an array, or the length of the
    '''    Public type.
    ''' </returns>
    '''=============================================================================
    Public Function Len6(ByVal value As VB6Variant) As Integer
        ' Get the Length of the value
        Return Len6(value.Value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of a string,
    '''    the number of elements in an array, or the length of the
    '''    Public type.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be the name of any variable data type except a variable 
    '''    of a user-defined type.
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a string,
    '''    the number of elements in an array, or the length of the
    '''    Public type.
    ''' </returns>
    '''=============================================================================
    Public Function Len6(ByVal value As Boolean) As Integer
        ' Get the Length of the value
        Return Len(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of a string,
    '''    the number of elements in an array, or the length of the
    '''    Public type.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be the name of any variable data type except a variable 
    '''    of a user-defined type.
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a string,
    '''    the number of elements in an array, or the length of the
    '''    Public type.
    ''' </returns>
    '''=============================================================================
    Public Function Len6(ByVal value As Byte) As Integer
        ' Get the Length of the value
        Return Len(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of a string.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be any valid string expression or any variable
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a string.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Len6(ByVal value As Char) As Integer
        ' Get the Length of the value
        Return If(Asc(value) <> 0, 1, 0)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of a date.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be the name of DateTime
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a DateTime.
    ''' </returns>
    '''=============================================================================
    Public Function Len6(ByVal value As DateTime) As Integer
        ' Get the Length of the value
        Return Len(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of Decimal.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be the name of Decimal
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a DateTime.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Len6(ByVal value As Decimal) As Integer
        ' Get the Length of the value
        Return Len(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of Double.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be the name of Double
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a Double.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Len6(ByVal value As Double) As Integer
        ' Get the Length of the value
        Return Len(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of Int16.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be the name of Int16
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a Int16.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Len6(ByVal value As Int16) As Integer
        ' Get the Length of the value
        Return Len(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of int32 value.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be the name of int32
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a int32.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Len6(ByVal value As Int32) As Integer
        ' Get the Length of the value
        Return Len(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of Int64.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be the name of Int64
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a Int64.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Len6(ByVal value As Int64) As Integer
        ' Get the Length of the value
        Return Len(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of object.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be the name of object
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a object.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Len6(ByVal value As Object) As Integer
        'Determine the Length of the Object type as per the given input values

        If value Is Nothing Then
            ' Return Nothing in an Integer function gives 0, so Nothing has length 0.
            Return Nothing
            'Check for a string
        ElseIf TypeOf value Is String Then
            ' Strings count characters and not bytes.
            Return Len6(CType(value, String))
            'Check for a VB6FileGetPut
        ElseIf TypeOf value Is IVB6FileGetPut Then
            Return Len6(DirectCast(value, IVB6FileGetPut))
        ElseIf TypeOf value Is IVB6FixedString Then
            ' A fixed string is measured by the length of its Value string.
            Return Len6(DirectCast(value, IVB6FixedString).Value)
        ElseIf TypeOf value Is AutoStringBuilder Then
            Return Len6(DirectCast(value, AutoStringBuilder))
        ElseIf TypeOf value Is Decimal Then
            ' A boxed Decimal or Double is measured by its text form; for example, 12.5 gives 4,
            ' not the byte size the typed overloads report.
            Return Len(CStr(value))
        ElseIf TypeOf value Is Double Then
            Return Len(CStr(value))
        ElseIf TypeOf value Is VB6Variant Then

            ' Except for strings and user-defined structures, the Len function returns the number of 
            ' bytes the variable occupies in the host computer's memory. 
            ' This is what the VB6 documentation says
            Return Len6(DirectCast(value, VB6Variant))
        End If

        ' If not found, treat it normally
        Return Len(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of Single.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be the name of Single
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a Single.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Len6(ByVal value As Single) As Integer
        ' Get the Length of the value
        Return Len(value)
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of a string.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be any valid string expression or any variable
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of a string.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Len6(ByVal value As String) As Integer

        'If value is nothing, return zero
        If value Is Nothing Then
            ' Nothing counts as an empty string, so the result is 0 and not an exception.
            Return 0

        End If
        Return value.Length()
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer value representing the length of the ValueType.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Must be the User Defined Type(Structure)
    ''' </param>
    ''' 
    ''' <returns>
    '''    An Integer value representing the length of the User Defined Type.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Len6(ByVal value As ValueType) As Integer

        ' Record types that implement IVB6FileGetPut are summed field by field so that string
        ' fields count their characters.
        If TypeOf value Is IVB6FileGetPut Then
            ' if the valuetype is fileGetPut, it has some properties which are not 
            ' blittable properties, so get the length of those too.
            Return Len6(DirectCast(value, IVB6FileGetPut))
        Else
            ' If the value is ValueType it is blittable and so we can get direct size
            Return System.Runtime.InteropServices.Marshal.SizeOf(value)
        End If
    End Function

    '******************************************************************************
    'Sums the lengths of the fields of an IVB6FileGetPut value
    '******************************************************************************
    Private Function Len6(ByVal value As IVB6FileGetPut) As Integer
        'Get the Length of the ValueOfFields object that implements the IVB6FileGetPut interface
        Dim Len As Integer
        ' GetFields() without flags returns every public field, static ones included. Non-public
        ' fields are not counted. The total does not depend on the order in which reflection lists
        ' the fields.
        For Each f As System.Reflection.FieldInfo In value.GetType().GetFields()
            'Calculate the Length of the member Fields in the value of the VB6FileGetPut
            Len += Len6(f.GetValue(value))
        Next f

        Return Len
    End Function

    '******************************************************************************
    'Implementation notes:
    '    This signatures calls RaiseError, so it has to be considered.
    '    In this implementation, removing this function, will lead to a
    '    compiler error.
    '******************************************************************************
    <Obsolete("As funções Load e Unload não são suportados para DataEnvironment. " & _
            "As funções Load6/Unload6 disparam exceções para este caso."), _
    VB6Annotation(WarningID:=VB6WarningID.DataEnvironmentLoadUnload)> _
    Public Sub Load6(ByVal dataEnv As IVB6DataEnvironment)
        ' This overload exists only to raise an error for data environments. It always raises
        ' UnsupportedMember.
        VB6Errors.UnsupportedMember( _
            "As funções Load e Unload não são suportados para DataEnvironment. " & _
            "As funções Load6/Unload6 disparam exceções para este caso.")
    End Sub

    '******************************************************************************
    '
    '******************************************************************************
    Public Sub Load6(ByRef obj As Object)
        ' This overload raises NullReference for Nothing, unlike the generic overload, which
        ' creates the form.
        If obj Is Nothing Then
            VB6Errors.NullReference(Nothing)
        ElseIf TypeOf obj Is System.Windows.Forms.Form Then
            ' Cast to the specific type and call the generic (strongly-typed) method
            Dim tmp As System.Windows.Forms.Form = DirectCast(obj, System.Windows.Forms.Form)
            ' The form goes through a typed local because a ByRef Object argument cannot bind to
            ' the generic ByRef T parameter.
            Load6(Of System.Windows.Forms.Form)(tmp)
            ' The possibly new instance is written back to the caller's variable.
            obj = tmp
        ElseIf TypeOf obj Is IVB6DataEnvironment Then
            VB6Errors.UnsupportedMember( _
                "As funções Load e Unload não são suportados para DataEnvironment. " & _
                "As funções Load6/Unload6 disparam exceções para este caso.")
        Else
            ' Any other type raises CantUnload here as well.
            VB6Errors.CantUnload(Nothing)
        End If
    End Sub

    '=============================================================================
    ''' <summary>
    '''    Loads an object.
    ''' </summary>
    ''' 
    ''' <param name="form">
    '''    Must be an Form type object. This argument must be passed by reference.
    ''' </param>
    ''' 
    ''' <remarks>
    '''    This version of Load can already handle the lazy form initialization sample:
    ''' 
    '''    Private Sub NewFormShow()
    '''        Dim newForm As NewForm
    '''        Load6(newForm)
    '''    End Sub
    ''' </remarks>
    '''=============================================================================
    Public Sub Load6(Of T As {New, Form})(ByRef form As T)
        ' Lazy initialization
        If form Is Nothing Then form = New T()
        ' The parameter is ByRef, so the caller's variable receives the new instance created
        ' above.
        If TypeOf form Is VB6Form Then
            ' Only VB6Form runs its load step. Other forms are only constructed.
            TryCast(form, VB6Form).PerformLoad()
        End If
    End Sub

    '=============================================================================
    ''' <summary>
    '''    Gets the Picture property of an object.
    ''' </summary>
    ''' 
    ''' <param name="filename">
    '''    Optional. String expression; name of the file from which to load the picture.
    '''    Any graphics format recognized by Visual Basic can be loaded. These include
    '''    bitmap (.bmp) files, icon (.ico) files, run-length encoded (.rle) files,
    '''    metafiles (.wmf and .emf), GIF files, and JPEG files. Must include path
    '''    information if the file isn't in the current path.
    ''' </param>
    ''' 
    ''' <param name="size">
    '''    Optional. If filename contains an icon library or cursor file, LoadPicture
    '''    chooses the best image size according to the current screen resolution and
    '''    hardware. You can optionally specify a different size in size.
    ''' </param>
    ''' 
    ''' <param name="colorDepth">
    '''    Optional. If filename contains an icon library or cursor file, LoadPicture
    '''    chooses the best color resolution according to the current screen resolution
    '''    and hardware. You can optionally specify a different color resolution in colordepth.
    ''' </param>
    ''' 
    ''' <param name="x">
    '''    Optional. Integer value; x-coordinates of the PictureBox, in pixels.
    ''' </param>
    ''' 
    ''' <param name="y">
    '''    Optional. Integer value; y-coordinates of the PictureBox, in pixels.
    ''' </param>
    ''' 
    ''' <returns>
    '''    Image reads the picture from the given file and returns the image.
    ''' </returns>  
    ''' 
    ''' <remarks>
    '''    The size, colorDepth, x and y are not supported; passing any of them
    '''    raises an unsupported member error.
    ''' </remarks>
    ''' 
    '''=============================================================================
    Public Function LoadPicture6(Optional ByVal filename As Object = Nothing, _
                                 Optional ByVal size As Object = Nothing, _
                                 Optional ByVal colorDepth As Object = Nothing, _
                                 Optional ByVal x As Object = Nothing, _
                                 Optional ByVal y As Object = Nothing) As Image
        filename = VB6SpecialMethods.GetDefaultMemberIfObject(filename)

        ' Get file name from FixNullString
        Dim fn As String = VB6Support.FixNullString0(filename)

        ' Check if file name length is zero(i.e., empty string)
        If fn.Length = 0 Then
            ' An empty file name returns Nothing instead of raising an error.
            Return Nothing
        End If

        '*********************************************************************
        'If size , colorDepth, x  or y not equal to their default values
        'raise error
        '*********************************************************************
        If size IsNot Nothing OrElse _
           colorDepth IsNot Nothing OrElse _
           x IsNot Nothing OrElse _
           y IsNot Nothing Then
            ' Any extra argument that is not Nothing raises an error, even one that looks like a
            ' default value such as 0.
            VB6Errors.UnsupportedMember( _
                       "A função LoadPicture não é completamente suportado. " & _
                       "A função LoadPicture6 dispara uma exceção se algum argumento além de FileName " & _
                       "for informado.")
        End If

        ' The whole file is read into memory before decoding.
        Dim byteArray As Byte() = System.IO.File.ReadAllBytes(fn)
        ' The stream is not disposed, because Image.FromStream needs its stream open for as long
        ' as the image is used.
        Dim ms = New System.IO.MemoryStream(byteArray)

        'Icon files are converted to a bitmap; if that fails the image
        'is loaded directly from the stream
        If Functions.GetImageFormat(byteArray) = ImgFormat.Icon Then
            Try
                ' The icon is requested at 256 by 256, and Icon picks the closest size the file
                ' holds.
                Return New Drawing.Icon(ms, 256, 256).ToBitmap()
            Catch
            End Try
        End If
        ' Non-icon files, and icons whose conversion failed, are decoded directly from the stream.
        Return Image.FromStream(ms)
    End Function

    '******************************************************************************
    ' LSet6
    '******************************************************************************
    Public Sub LSet6(ByRef var As String, ByVal value As Object)
        LSet6(var, Functions.FixNullString(value))
    End Sub

    '******************************************************************************
    '   This is a VBA-like fixed string copy (Left align)
    ' obs:  It is the main string copy that should be used but only when the
    '       string var is not known as a type instead of obj
    '******************************************************************************
    Public Sub LSet6(ByRef var As String, ByVal value As String)
        ' The current length of var sets the width; for example, var "xxxxx" with value "ab"
        ' becomes "ab   " and a longer value is cut. var must not be Nothing, since its length is read.
        var = Strings.LSet(value, var.Length)
    End Sub

    '******************************************************************************
    '
    '******************************************************************************
    <Obsolete("A palavra-chave LSet não tem suporte para estruturas. A versão existente" & _
    " irá tentar fazer a cópia, mas pode provocar erros na aplicação."), _
    VB6Annotation(WarningID:=VB6WarningID.LSet_Structures)> _
    Public Sub LSet6(Of TDest As Structure, TSource As Structure)(ByRef dest As TDest, ByVal source As TSource)
        ' The copy is done byte for byte through unmanaged memory by LSet6_Safe.
        LSet6_Safe(dest, source)
    End Sub

    '******************************************************************************
    '
    '******************************************************************************
    Friend Sub LSet6_Safe(Of TDest As Structure, TSource As Structure)(ByRef dest As TDest, ByVal source As TSource)
        Dim destPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Runtime.InteropServices.Marshal.SizeOf(source))
        Try
            ' The memory is fresh, so there are no old contents to free.
            System.Runtime.InteropServices.Marshal.StructureToPtr(source, destPtr, False)
            ' The bytes written from source are read back as TDest, so fields are matched by memory
            ' layout and not by name.
            dest = CType((System.Runtime.InteropServices.Marshal.PtrToStructure(destPtr, GetType(TDest))), TDest)
            ' Frees the unmanaged copies (such as strings) that StructureToPtr made of source's fields.
            System.Runtime.InteropServices.Marshal.DestroyStructure(destPtr, GetType(TSource))
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(destPtr)
        End Try
    End Sub

    '=============================================================================
    ''' <summary>
    '''    Displays a message in a dialog .
    ''' </summary>
    ''' 
    ''' <param name="prompt"> 
    '''    Required. String expression displayed as the message in the dialog box.
    ''' </param>
    ''' 
    ''' <param name="buttons">
    '''    Optional. Numeric expression that is the sum of values specifying the number 
    '''    and type of buttons to display, the icon style to use, the identity of the 
    '''    default button and the modality of the message box.
    ''' </param>
    ''' 
    ''' <param name="title">
    '''    Optional. String expression displayed in the title bar 
    '''    of the dialog.
    ''' </param>
    ''' 
    ''' <returns>
    '''    It returns a constant indication which button is clicked on message box.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function MsgBox6(ByVal prompt As Object, _
                            Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, _
                            Optional ByVal title As String = Nothing) As MsgBoxResult

        prompt = VB6SpecialMethods.GetDefaultMemberIfObject(prompt)

        ' When both DefaultButton2 and DefaultButton3 are set (256 + 512), both are cleared, so
        ' the first button becomes the default. For example, YesNoCancel Or 768 becomes plain
        ' YesNoCancel.
        If ((buttons And (MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.DefaultButton3)) = _
            (MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.DefaultButton3)) Then
            buttons = buttons And Not (MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.DefaultButton3)
        End If

        'If title is nothing return the title of the application
        If title Is Nothing Then
            ' Only Nothing is replaced by the application title. An empty string is passed through
            ' as is.
            title = My.Application.Info.Title
        End If

        Try
            ' The flag is set inside Try so that Finally clears it even when the dialog call
            ' throws.
            VB6Support.IsMsgBoxActive = True
            ' The prompt was resolved to its default member above, and GetDisplayString turns it
            ' into the text shown.
            Return MsgBox(VB6Utils.GetDisplayString(prompt), buttons, title)
        Finally
            VB6Support.IsMsgBoxActive = False
        End Try
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns a Long value representing the red-green-blue (RGB) color value
    '''    corresponding to the specified VBA color number.
    ''' </summary>
    ''' 
    ''' <param name="colorNumber">
    '''    Required. Integer value from 0 to 15 indicating the color desired.
    ''' </param>
    ''' 
    ''' <returns>
    '''    It returns a Long value representing the red-green-blue (RGB) color value
    '''    corresponding to the specified VBA color number.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function QBColor6(ByVal colorNumber As Int32) As Color
        ' QBColor accepts only 0 to 15 and throws ArgumentException otherwise.
        Return VB6Support.FromOleColor6(QBColor(colorNumber))
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns a Long value representing the red-green-blue (RGB) color value
    '''    corresponding to the specified VBA color number.
    ''' </summary>
    ''' 
    ''' <param name="colorNumber">
    '''    Required. Object value from 0 to 15 indicating the color desired.
    ''' </param>
    ''' 
    ''' <returns>
    '''    It returns a Long value representing the red-green-blue (RGB) color value
    '''    corresponding to the specified VBA color number.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function QBColor6(ByVal colorNumber As Object) As Color
        ' CInt rounds halves to even before the color lookup.
        Return QBColor6(CInt(colorNumber))
    End Function

    '******************************************************************************
    'Changing the Dots to Colons IF AND ONLY IF the regex 
    'determines the date to be of a particular format.
    '******************************************************************************
    Private Function ReplaceDots(ByVal value As Object) As String
        ' Only a day/month/year date followed by an hour.minute(.second) time qualifies. The same
        ' separator must be used in the date, and the match need not start at the beginning of the
        ' string.
        Dim dateString As String = Functions.FixNullString(value)
        Dim m As Match = _
            Regex.Match(dateString, _
                        "(?<dd>\d+)(?<sep>[/-])(?<mm>\d+)\k<sep>(?<yy>\d+)\s*(?<hh>\d+)\.(?<min>\d+)(\.(?<sec>\d+))?")
        If Not m.Success Then
            ' Nothing tells callers that no rewrite applies.
            Return Nothing
        End If

        ' Every dot in the string is replaced, not only those in the time; for example,
        ' "31/01/2012 10.30.15" becomes "31/01/2012 10:30:15".
        Return dateString.Replace("."c, ":"c)
    End Function

    '******************************************************************************
    'Changing the string 'DateTime' passed in if it is in a particular format.
    '******************************************************************************
    Private Function ReverseDayMonth(ByVal value As Object) As String
        ' The match is not anchored, so any text before the first number/sep/number/sep/number run
        ' is dropped. Everything after the year is kept as the time part.
        Dim m As Match = Regex.Match(Functions.FixNullString(value), "(?<mm>\d+)(?<sep>[/-])(?<dd>\d+)\k<sep>(?<yy>\d+)(?<hh>.*)")
        If Not m.Success Then
            Return Nothing
        End If

        ' The format order is day, sep, month, sep, year, then the rest, so the first two numbers
        ' trade places.
        Dim dateString As String = _
           String.Format("{1}{0}{2}{0}{3}{4}", _
                         m.Groups("sep").Value, _
                         m.Groups("dd").Value, _
                         m.Groups("mm").Value, _
                         m.Groups("yy").Value, _
                         m.Groups("hh").Value _
                        )
        Return dateString
    End Function

    '******************************************************************************
    'Changing the string 'DateTime' passed in if it is in a particular format.
    '******************************************************************************
    Private Function ReverseYearMonthDay(ByVal value As Object) As String
        ' Only 1 to 12, with an optional leading zero, is accepted as the month. This stops a
        ' day/month/year string with a large first number from being read as year-first.
        Dim matchDate As Match = _
            Regex.Match(Functions.FixNullString(value), _
            "(?<yy>\d+)(?<sep>[/-])(?<mm>0?[1-9]|1[0-2])\k<sep>(?<dd>\d+)(?<hh>.*)")

        If Not matchDate.Success Then
            Return Nothing
        End If

        ' The output is day-first with the original separator; for example, "2012-1-31 8:00"
        ' becomes "31-1-2012 8:00".
        Dim dateString As String = _
            String.Format("{1}{0}{2}{0}{3}{4}", _
                 matchDate.Groups("sep").Value, _
                 matchDate.Groups("dd").Value, _
                 matchDate.Groups("mm").Value, _
                 matchDate.Groups("yy").Value, _
                 matchDate.Groups("hh").Value _
            )
        Return dateString
    End Function

    '******************************************************************************
    'Arguments:  Int32, Int32, Int32
    '******************************************************************************
    Public Function RGB6(ByVal red As Int32, ByVal green As Int32, ByVal blue As Int32) As Color
        ' RGB packs red into the low byte; for example, RGB(255, 0, 0) is 255. The result is then
        ' converted to a Color.
        Return VB6Support.FromOleColor6(RGB(red, green, blue))
    End Function

    '******************************************************************************
    'Arguments:  Object, Object, Object
    '******************************************************************************
    Public Function RGB6(ByVal red As Object, ByVal green As Object, ByVal blue As Object) As Color
        ' Each component is converted with CInt, which rounds halves to even.
        Return RGB6(CInt(red), CInt(green), CInt(blue))
    End Function

    '=============================================================================
    ''' <summary>
    '''   Returns a variant rounded to a specific number of digits.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''   Required. Numeric expression being rounded.
    ''' </param>
    ''' 
    ''' <param name="numDigits">
    '''   Optional. Integer expression representing the number of places to round.
    '''   Default value is 0 (round to an Integer).
    ''' </param>
    ''' 
    ''' <returns>
    '''   It returns the rounded decimal value depend upon the parameters passed.
    ''' </returns>
    '''=============================================================================
    Public Function Round6(ByVal value As VB6Variant, Optional ByVal numDigits As Int32 = 0) As VB6Variant
        ' A Null variant is returned unchanged instead of raising an error.
        If value.IsNull Then
            Return value
        End If
        ' The result is rewrapped as a variant, so the caller keeps the Variant type.
        Return VB6VariantMethods.CVar6(Round6(value.Value, numDigits))
    End Function

    '=============================================================================
    ''' <summary>
    '''   Returns a Byte rounded to a specific number of digits.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''   Required. Numeric expression being rounded.
    ''' </param>
    ''' 
    ''' <param name="numDigits">
    '''   Optional. Integer expression representing the number of places to round.
    '''   Default value is 0 (round to an Integer).
    ''' </param>
    ''' 
    ''' <returns>
    '''   It returns the rounded decimal value depend upon the parameters passed.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Round6(ByVal value As Byte, Optional ByVal numDigits As Int32 = 0) As Byte
        ' Whole numbers round through Decimal, so any valid numDigits leaves the value unchanged.
        ' The call still enforces the 0 to 28 range that Math.Round(Decimal) requires.
        Return System.Convert.ToByte(Math.Round(New Decimal(value), numDigits))
    End Function

    '=============================================================================
    ''' <summary>
    '''   Returns a Decimal rounded to a specific number of digits.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''   Required. Numeric expression being rounded.
    ''' </param>
    ''' 
    ''' <param name="numDigits">
    '''   Optional. Integer expression representing the number of places to round.
    '''   Default value is 0 (round to an Integer).
    ''' </param>
    ''' 
    ''' <returns>
    '''   It returns the rounded decimal value depend upon the parameters passed.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Round6(ByVal value As Decimal, Optional ByVal numDigits As Int32 = 0) As Decimal
        ' Math.Round rounds midpoints to even, so Round6(2.5D) is 2 and Round6(2.345D, 2) is 2.34.
        ' numDigits must be 0 to 28.
        Return System.Math.Round(value, numDigits)
    End Function

    '=============================================================================
    ''' <summary>
    '''   Returns a Double rounded to a specific number of digits.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''   Required. Numeric expression being rounded.
    ''' </param>
    ''' 
    ''' <param name="numDigits">
    '''   Optional. Integer expression representing the number of places to round.
    '''   Default value is 0 (round to an Integer).
    ''' </param>
    ''' 
    ''' <returns>
    '''   It returns the rounded decimal value depend upon the parameters passed.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Round6(ByVal value As Double, Optional ByVal numDigits As Int32 = 0) As Double
        ' numDigits must be 0 to 15 for Double. Midpoints round to even, and binary representation
        ' can put a value just under a written midpoint.
        Return System.Math.Round(value, numDigits)
    End Function

    '=============================================================================
    ''' <summary>
    '''   Returns a Int16 rounded to a specific number of digits.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''   Required. Numeric expression being rounded.
    ''' </param>
    ''' 
    ''' <param name="numDigits">
    '''   Optional. Integer expression representing the number of places to round.
    '''   Default value is 0 (round to an Integer).
    ''' </param>
    ''' 
    ''' <returns>
    '''   It returns the rounded decimal value depend upon the parameters passed.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Round6(ByVal value As Int16, Optional ByVal numDigits As Int32 = 0) As Int16
        ' As with the other whole-number overloads, the Decimal round trip keeps the value, and
        ' ToInt16 cannot overflow for an unchanged Int16.
        Return System.Convert.ToInt16(Math.Round(New Decimal(value), numDigits))
    End Function

    '=============================================================================
    ''' <summary>
    '''   Returns a Int32 rounded to a specific number of digits.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''   Required. Numeric expression being rounded.
    ''' </param>
    ''' 
    ''' <param name="numDigits">
    '''   Optional. Integer expression representing the number of places to round.
    '''   Default value is 0 (round to an Integer).
    ''' </param>
    ''' 
    ''' <returns>
    '''   It returns the rounded decimal value depend upon the parameters passed.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Round6(ByVal value As Int32, Optional ByVal numDigits As Int32 = 0) As Int32
        ' Same as the Int16 overload: the value comes back unchanged unless numDigits is out of
        ' range.
        Return System.Convert.ToInt32(Math.Round(New Decimal(value), numDigits))
    End Function

    '=============================================================================
    ''' <summary>
    '''   Returns a Single boxed object rounded to a specific number of digits.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''   Required. Numeric expression being rounded.
    ''' </param>
    ''' 
    ''' <param name="numDigits">
    '''   Optional. Integer expression representing the number of places to round.
    '''   Default value is 0 (round to an Integer).
    ''' </param>
    ''' 
    ''' <returns>
    '''   It returns the rounded decimal value depend upon the parameters passed.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Round6(ByVal value As Object, Optional ByVal numDigits As Int32 = 0) As Object
        ' A boxed Decimal stays Decimal, so it is not rounded through Double.
        If TypeOf value Is Decimal Then
            Return Round6(CDec(value), numDigits)
        End If

        'Replaces the value if it is of variant type and null type
        If VB6VariantMethods.IsNull6(value) Then
            ' Null is returned as is rather than raising InvalidUseOfNull.
            Return value
        End If

        'Unbox the VB6 Variant type
        value = VB6VariantMethods.GetVB6VariantValue(value)
        ' Every other value is unwrapped from a variant and rounded as Double, so a boxed Int32
        ' comes back as a Double.
        Return Round6(CDbl(value), numDigits)
    End Function

    '=============================================================================
    ''' <summary>
    '''   Returns a Single rounded to a specific number of digits.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''   Required. Numeric expression being rounded.
    ''' </param>
    ''' 
    ''' <param name="numDigits">
    '''   Optional. Integer expression representing the number of places to round.
    '''   Default value is 0 (round to an Integer).
    ''' </param>
    ''' 
    ''' <returns>
    '''   It returns the rounded decimal value depend upon the parameters passed.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Round6(ByVal value As Single, Optional ByVal numDigits As Int32 = 0) As Single
        ' The value is widened to Double for rounding and narrowed back, and numDigits must be 0
        ' to 15.
        Return CSng(System.Math.Round(value, numDigits))
    End Function

    '=============================================================================
    ''' <summary>
    '''   Returns a Double value  on the string rounded to a specific number of digits.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''   Required. Numeric expression being rounded.
    ''' </param>
    ''' 
    ''' <param name="numDigits">
    '''   Optional. Integer expression representing the number of places to round.
    '''   Default value is 0 (round to an Integer).
    ''' </param>
    ''' 
    ''' <returns>
    '''   It returns the rounded decimal value depend upon the parameters passed.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Round6(ByVal value As String, Optional ByVal numDigits As Int32 = 0) As Double
        ' The string is parsed with CDbl under the current culture. A non-numeric string throws
        ' InvalidCastException.
        Return System.Math.Round(CDbl(value), numDigits)
    End Function
    '******************************************************************************
    ' RSet6
    '******************************************************************************

    Public Sub RSet6(ByRef var As String, ByVal value As Object)
        RSet6(var, Functions.FixNullString(value))
    End Sub

    '******************************************************************************
    ' This is a VBA-like fixed string copy (right align)
    ' obs:  It is the main string copy that should be used but only when the
    '       string var is not known as a type instead of obj
    '******************************************************************************
    Public Sub RSet6(ByRef var As String, ByVal value As String)
        ' The current length of var sets the width; for example, var "xxxxx" with value "ab"
        ' becomes "   ab" and a longer value keeps its leftmost characters. var must not be Nothing.
        var = Strings.RSet(value, var.Length)
    End Sub

    '******************************************************************************
    'Saves the picture as a bitmap
    '******************************************************************************
    Public Sub SavePicture6(ByVal img As Image, ByVal filename As Object)
        SavePicture6(img, VB6Support.FixNullString0(filename))
    End Sub

    '******************************************************************************
    'Saves the picture as a bitmap
    '******************************************************************************
    Public Sub SavePicture6(ByVal img As Image, ByVal filename As String)
        If img Is Nothing Then
            ' A missing image raises InvalidPropertyValue before Save is reached.
            VB6Errors.InvalidPropertyValue(Nothing)
        End If
        ' The file is always written as a bitmap, whatever extension filename has.
        img.Save(filename, Imaging.ImageFormat.Bmp)
    End Sub

    '=============================================================================
    ''' <summary>
    '''    Returns an Integer indicating the sign of a number.
    ''' </summary>
    ''' 
    ''' <param name="value">
    '''    Required. Any valid numeric value.
    ''' </param>
    ''' 
    ''' <returns>
    '''    It returns Integer indicating the sign of a number.
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function Sign6(ByVal value As Object) As Int32

        ' Given value is of decimal type so call math class sign function which 
        '  accepts decimal.This is because VB6 system uses optimal box types for sending in params.
        If TypeOf value Is Decimal Then
            ' A boxed Decimal is signed without being converted to Double.
            Return Math.Sign(CDec(value))
        Else
            'Raise error if given value is null
            If VB6VariantMethods.IsNull6(value) Then
                VB6Errors.InvalidUseOfNull(Nothing)
            End If

            ' Get the value from the variant if the given value is variant
            value = VB6VariantMethods.GetVB6VariantValue(value)
            ' Returns -1, 0 or 1. Math.Sign throws ArithmeticException for NaN.
            Return Math.Sign(CDbl(value))
        End If
    End Function

    '******************************************************************************
    '
    '******************************************************************************
    Public Function Split6(ByVal Expression As String, _
                           Optional ByVal Delimiter As String = " ", _
                           Optional ByVal Limit As Integer = -1, _
                           Optional ByVal Compare As Microsoft.VisualBasic.CompareMethod = CompareMethod.Binary) As String()
        ' Nothing or "" gives a zero-length array, whose UBound is -1. Split itself would return
        ' one empty element.
        If String.IsNullOrEmpty(Expression) Then
            Return New String() {}
        Else
            Return Microsoft.VisualBasic.Split(Expression, Delimiter, Limit, Compare)
        End If
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns the square root of a number.
    ''' </summary>
    ''' <param name="value">
    '''    Required. Any valid numeric value. 
    ''' </param>
    ''' <returns>
    '''    It returns Double value of the square root of a number.
    ''' </returns>  
    '''=============================================================================
    Public Function Sqrt6(ByVal value As Object) As Double

        ' Given value is of decimal type so call math class sqrt function which 
        ' accepts decimal
        If TypeOf value Is Decimal Then
            ' A Decimal is widened to Double, because Math.Sqrt takes only Double.
            Return System.Math.Sqrt(CType(value, Decimal))
        Else

            'Raise error if given value is null
            If VB6VariantMethods.IsNull6(value) Then
                VB6Errors.InvalidUseOfNull(Nothing)
            End If
            ' Get the value from the variant if the given value is variant

            value = VB6VariantMethods.GetVB6VariantValue(value)
            ' A negative input gives NaN and does not raise an error.
            Return System.Math.Sqrt(CDbl(value))
        End If
    End Function

    '******************************************************************************
    ' Str6
    '******************************************************************************
    Public Function Str6(ByVal value As Object) As String
        ' The default member is resolved before the checks below.
        value = VB6SpecialMethods.GetDefaultMember6(Of Integer)(value)
        If IsNumeric(value) Then
            ' Non-negative numbers get a leading space; for example, Str(5) is " 5" and Str(-5) is
            ' "-5".
            Return Str(value)
        ElseIf IsDate6(value) Then
            ' An empty style gives the general date format.
            Return Format(value, String.Empty)
        End If

        'otherwise, raise type mismatch and return ""...
        VB6Errors.TypeMismatch(Nothing)
        ' Reached only when TypeMismatch returns normally.
        Return Nothing
    End Function

    '******************************************************************************
    ' StrConv6
    '******************************************************************************
    Public Function StrConv6(ByVal value As Object, _
                             ByVal convType As VBA.VbStrConv, _
                             Optional ByVal localeID As Int32 = 0) As Object
        ' Byte arrays take a separate path: the bytes are rewritten first and only then turned
        ' into a string.
        Dim tmp As Byte() = TryCast(value, Byte())
        If tmp IsNot Nothing Then
            ' With the default locale, a Unicode conversion of bytes is simply a decode with the
            ' system ANSI code page (Encoding.Default on .NET Framework).
            If convType = VBA.VbStrConv.vbUnicode AndAlso localeID = 0 Then
                ' This convertion types for strings without unicode characters,
                ' or in other way strings with single bytes characters
                Return Text.Encoding.Default.GetString(tmp)
            End If
            Dim bytes = StrConv6(tmp, convType, localeID)
            ' An odd-length result from a FromUnicode conversion is returned as bytes, because it
            ' cannot be read back as whole two-byte characters.
            If (bytes.Length Mod 2) <> 0 AndAlso (convType And VBA.VbStrConv.vbFromUnicode) <> 0 Then
                Return bytes
            End If

            ' The remaining flags, such as case or width, are applied to the converted text with
            ' both Unicode flags removed.
            Return StrConv(VB6Support.ByteArrayToString6(bytes), convType And Not (VBA.VbStrConv.vbFromUnicode Or VBA.VbStrConv.vbUnicode), localeID)
        Else
            value = VB6SpecialMethods.GetDefaultMember6(Of Object)(value)
            Dim stringValue As String = CStr(value)
            ' With the default locale, FromUnicode on a string is a plain encode to ANSI bytes, so
            ' the result is a Byte array and not a String.
            If convType = VBA.VbStrConv.vbFromUnicode AndAlso localeID = 0 Then
                ' This convertion types for strings without unicode characters,
                ' or in other way strings with single bytes characters
                Return Text.Encoding.Default.GetBytes(stringValue)
            End If
            ' An odd-length string cannot be paired into whole characters, so it is first turned
            ' into bytes and handled by the byte overload.
            If (stringValue.Length Mod 2) <> 0 AndAlso (convType And VBA.VbStrConv.vbFromUnicode) <> 0 Then
                Return StrConv6(VB6Support.StringToByteArray6(stringValue), convType, localeID)
            End If

            ' Even-length strings and all other conversions stay on the string path and return a
            ' String.
            Return StrConv6(stringValue, convType, localeID)

        End If
    End Function

    '******************************************************************************
    ' StrConv6
    '******************************************************************************    
    Private Function StrConv6(ByVal value As String, _
                              ByVal convType As VBA.VbStrConv, _
                              Optional ByVal localeID As Int32 = 0) As String
        ' Each character is split into two characters, low byte first and high byte second; for
        ' example "A" becomes Chr(&H41) followed by Chr(0), so the result is twice as long as the
        ' input.
        If (convType And VBA.VbStrConv.vbUnicode) <> 0 Then
            ' Only the low byte (ie the 1st byte) of each wide char is used.
            Dim bytes As New Text.StringBuilder
            For Each c As Char In value
                bytes.Append(Chr(AscW(c) And &HFF))
                bytes.Append(Chr(AscW(c) >> 8))
            Next
            value = bytes.ToString
            ' The Unicode flags are cleared so that the final StrConv call applies only the
            ' remaining conversions, such as case or width.
            convType = convType And Not (VBA.VbStrConv.vbUnicode Or VBA.VbStrConv.vbFromUnicode)
        ElseIf (convType And VBA.VbStrConv.vbFromUnicode) <> 0 Then
            Dim s As New Text.StringBuilder
            ' Characters are read in pairs and joined back into one UTF-16 unit with the first as
            ' the low byte; for example Chr(&H41) & Chr(0) becomes "A". An odd trailing character
            ' is kept alone.
            For i As Int32 = 0 To value.Length - 1 Step 2
                Dim c As UInt16 = AscW(value.Chars(i))
                If i + 1 < value.Length Then
                    c += CUShort(AscW(value.Chars(i + 1)) << 8)
                End If
                s.Append(ChrW(c))
            Next
            value = s.ToString
            ' As in the other branch, the Unicode flags are dropped before StrConv sees convType.
            convType = convType And Not (VBA.VbStrConv.vbFromUnicode Or VBA.VbStrConv.vbUnicode)
        End If
        ' Reached with the original string when neither Unicode flag is set, so plain case or
        ' width conversions pass straight through.
        Return StrConv(value, convType, localeID)
    End Function

    '******************************************************************************
    ' StrConv6
    '******************************************************************************
    Private Function StrConv6(ByVal value As Byte(), _
                              ByVal convType As VBA.VbStrConv, _
                              Optional ByVal localeID As Int32 = 0) As Byte()
        Dim bytes As Byte() = Nothing
        Dim index As Int32 = 0
        ' Each byte becomes two output bytes, so the buffer holds Length * 2 bytes and the index
        ' moves by two per input byte.
        If (convType And VBA.VbStrConv.vbUnicode) <> 0 Then
            ReDim bytes(value.Length * 2 - 1)
            For i As Int32 = 0 To value.Length - 1
                Dim b As Byte() = VB6Support.StringToByteArray6(CStr(Chr(value(i))))
                bytes(index) = b(0)
                bytes(index + 1) = b(1)
                index += 2
            Next
            Return bytes
        ElseIf (convType And VBA.VbStrConv.vbFromUnicode) = 0 Then
            ' Without either Unicode flag no byte conversion is done here, and the bytes are
            ' returned as they are.
            Return value
        Else
            Dim b As New List(Of Byte)
            ' Lets get the Conversion according to the type
            For i As Int32 = 0 To value.Length - 1 Step 2
                Dim c As UInt16 = value(i)
                If i + 1 < value.Length Then
                    c += CUShort(CInt(value(i + 1)) << 8)
                End If
                ' The output length can differ from half the input length, because a double-byte
                ' code page may give two bytes for one character.
                b.AddRange(Text.Encoding.Default.GetBytes(CStr(ChrW(c))))
            Next
            'Return the value in the list of bytes
            Return b.ToArray()
        End If
    End Function

    '=============================================================================
    ''' <summary>
    '''    Returns a new string of length number, whose characters all are the 
    '''    first character of character. If character evaluates to a null 
    '''    string or Nothing, Visual Basic returns a zero-length string ("").
    ''' </summary>
    ''' 
    ''' <param name="number">
    '''    Required. Integer that specifies the length of the returned string.
    '''    If number is 0 or Nothing, a zero-length string is returned.
    ''' </param>
    ''' 
    ''' <param name="character">
    '''    Required. Any CHar or Integer value that specifies the character 
    '''    (or Char code) of the returned string.
    '''    If character is Int32 then the low byte of the value is used as the
    '''    character code(so can be higher than the usual .NET 0-65535 range).
    ''' </param>
    ''' 
    ''' <returns>
    '''    The function returns the string value of new values. 
    ''' </returns>
    ''' 
    '''=============================================================================
    Public Function String6(ByVal number As Int32, ByVal character As Object) As String

        'Get the value from the VB6Variant if given character is VB6Variant
        character = VB6SpecialMethods.GetDefaultMember6(Of Char)(character)
        ' A count of 0 or a Null character gives "" before the character is inspected.
        If number = 0 OrElse VB6VariantMethods.IsNull6(character) Then
            Return String.Empty
        ElseIf TypeOf character Is Integer Then
            ' An Integer is used as a character code through Chr.
            Return StrDup(number, Chr(CInt(character)))
        Else
            ' For anything else, StrDup repeats the first character of its text. An empty text or
            ' a negative count makes StrDup throw ArgumentException.
            Return StrDup(number, character.ToString())
        End If
    End Function

    '******************************************************************************
    ' Runtime methods
    '******************************************************************************
    Public Function Timer6() As Single
        ' Seconds since midnight, so the value restarts at 0 every midnight. Single keeps about
        ' seven significant digits, so late in the day only about hundredths of a second remain.
        Return CSng(Microsoft.VisualBasic.DateAndTime.Timer)
    End Function

    '******************************************************************************
    'Trims left and right
    '******************************************************************************
    Private Function TrimString0(ByVal value As Object) As Object
        'Check if the value is string and is not nothing
        If TypeOf value Is String AndAlso value IsNot Nothing Then
            ' Trim the value. At the same time replace ControlChars.NullChar with vbNullString
            Return Trim(VB6Support.FixNullString0(value.ToString()))
        Else
            ' Non-strings are returned untouched. Strings inside variants are trimmed later by
            ' callers that unwrap them.
            Return value
        End If
    End Function

    '******************************************************************************
    '
    '******************************************************************************
    Public Function TypeName6(ByVal value As Object) As String
        If value Is Nothing Then
            ' Nothing gives the text "Nothing".
            Return "Nothing"
        ElseIf TypeOf value Is VB6Variant Then
            Return DirectCast(value, VB6Variant).TypeName
        ElseIf value.GetType().IsCOMObject Then
            'COM class names lose their "Class" suffix
            Return Functions.DeleteSuffix(TypeName(value), "Class")
        ElseIf value.GetType().IsArray Then
            ' An array is named by its element type plus "()", so Int32() gives "Long()".
            Return TypeName6(value.GetType().GetElementType()) & "()"
        Else
            Return TypeName6(value.GetType())
        End If
    End Function

    '******************************************************************************
    '
    '******************************************************************************
    Private Function TypeName6(ByVal type As Type) As String
        ' Does the class define a VB6ObjectAttribute?
        Dim objectAttribute As VB6ObjectAttribute = Nothing
        If Functions.TryGetCustomAttribute(Of VB6ObjectAttribute)(type, objectAttribute) Then
            ' The attribute's TypeName must contain a dot; the part after the first dot is used,
            ' so "Lib.Widget" gives "Widget".
            Return objectAttribute.TypeName.Split("."c)(1)
        ElseIf type Is GetType(VB6Variant) Then
            Return "Variant"
        Else
            ' CLR names are mapped to VB6 names: Int16 gives "Integer" and Int32 gives "Long".
            Select Case type.FullName
                Case "System.Int16"
                    Return "Integer"
                Case "System.Int32"
                    Return "Long"
                Case "System.DateTime"
                    Return "Date"
                Case "System.DBNull"
                    Return "Null"
                Case "System.Decimal"
                    ' Decimal reports "Decimal" or "Currency" depending on the shared setting.
                    Return If(VB6Variant.TreatCurrencyAsDecimal, _
                                "Decimal", "Currency")
                Case Else
                    ' Other types use their short .NET name, such as "String" or "Double".
                    Return type.Name
            End Select
        End If
    End Function

    '******************************************************************************
    'Implementation notes:
    '    This signatures calls RaiseError, so it has to be considered.
    '    In this implementation, removing this function, will lead to a
    '    compiler error.
    '******************************************************************************
    <Obsolete("As funções Load e Unload não são suportados para DataEnvironment. " & _
            "As funções Load6/Unload6 disparam exceções para este caso."), _
    VB6Annotation(WarningID:=VB6WarningID.DataEnvironmentLoadUnload)> _
    Public Sub Unload6(ByVal dataEnv As IVB6DataEnvironment)
        ' Like Load6 for data environments, this overload always raises UnsupportedMember.
        VB6Errors.UnsupportedMember( _
            "As funções Load e Unload não são suportados para DataEnvironment. " & _
            "As funções Load6/Unload6 disparam exceções para este caso.")
    End Sub

    '******************************************************************************
    '
    '******************************************************************************
    Public Sub Unload6(ByVal form As VB6Form)
        ' This overload always passes True for justHideIt.
        Unload6(form, True)
    End Sub

    '******************************************************************************
    '
    '******************************************************************************
    Public Sub Unload6(ByVal obj As Object)
        ' Nothing raises NullReference instead of being ignored.
        If obj Is Nothing Then
            VB6Errors.NullReference(Nothing)
        ElseIf TypeOf obj Is VB6Form Then
            Unload6(DirectCast(obj, VB6Form))
        ElseIf TypeOf obj Is System.Windows.Forms.Form Then
            ' Plain forms are simply closed, without the load and hide bookkeeping of VB6Form.
            DirectCast(obj, System.Windows.Forms.Form).Close()
        ElseIf TypeOf obj Is IVB6DataEnvironment Then
            VB6Errors.UnsupportedMember( _
                "As funções Load e Unload não são suportados para DataEnvironment. " & _
                "As funções Load6/Unload6 disparam exceções para este caso.")
        Else
            ' Any other non-Nothing object raises CantUnload.
            VB6Errors.CantUnload(Nothing)
        End If
    End Sub

    '******************************************************************************
    '
    '******************************************************************************
    Public Sub Unload6(ByVal form As VB6Form, ByVal justHideIt As Boolean)
        ' Nothing happens while the application is exiting or when the form was never loaded.
        If Not VB6Form.ApplicationIsExiting AndAlso _
           form.HasBeenLoaded Then
            ' Both flags are reset before each Close so that every unload starts with them False.
            form.FormIsHiding = False
            form.OnFormClosingExecuted = False
            form.Close()

            ' This is checked after Close returns, so it reflects what the form's closing handlers
            ' decided.
            If form.FormIsUnloaded Then
                'This occurs if we "just" hid the form, or if the form was successfully unloaded
                If justHideIt Then
                    ' The form is hidden only when the caller asked for it and the close went
                    ' ahead.
                    form.Visible = False
                End If
            End If

        End If
    End Sub

    '******************************************************************************
    ' VarType6
    '******************************************************************************
    Public Function VarType6(ByVal value As Object) As VariantType
        If value Is Nothing Then
            ' Nothing is reported as Empty.
            Return VariantType.Empty
            ' Get the Array variant type and Variant type from the value
        ElseIf TypeOf value Is IVB6Array Then
            Dim t As Type = value.GetType()
            ' The Array flag is combined with the element's VarType. The concrete type must be
            ' generic, or GetGenericArguments()(0) throws.
            Return VariantType.Array Or VB6Variant.GetVarType(t.GetGenericArguments()(0))
            ' Check if the Given Value is of VB6Variant then return variant type for the value
        ElseIf TypeOf value Is VB6Variant Then
            Return DirectCast(value, VB6Variant).VarType
        End If
        ' Get the value from the Variant
        value = VB6VariantMethods.GetVB6VariantValue(value)
        Return VB6Variant.GetVarType(value.GetType())
    End Function

    Public ReadOnly Property App6() As VB6App
        Get
            ' Each thread gets its own App object.
            If t_app6 Is Nothing Then
                t_app6 = New VB6App()
            End If
            Return t_app6
        End Get
    End Property

    Public ReadOnly Property Clipboard6() As VB6Clipboard
        Get
            ' One clipboard object is shared by the whole process.
            If _clipboard6 Is Nothing Then
                _clipboard6 = New VB6Clipboard()
            End If
            Return _clipboard6
        End Get
    End Property

    Public ReadOnly Property DBEngine6() As DAODBEngine
        Get
            If _dbEngine6 Is Nothing Then
                _dbEngine6 = New DAODBEngine()
            End If
            Return _dbEngine6
        End Get
    End Property

    Public ReadOnly Property Forms6() As VB6Forms
        Get
            If _forms6 Is Nothing Then
                _forms6 = New VB6Forms()
            End If
            Return _forms6
        End Get
    End Property

    Public ReadOnly Property Licenses6() As VB6Licenses
        Get
            If t_licenses6 Is Nothing Then
                t_licenses6 = New VB6Licenses()
            End If
            Return t_licenses6
        End Get
    End Property

    Public Property Printer6() As VB6Printer
        Get
            If t_printer6 Is Nothing Then
                t_printer6 = New VB6Printer()
            End If
            Return t_printer6
        End Get
        Set(ByVal value As VB6Printer)
            ' The value must not be Nothing, since its PrinterObject is cleared right after it is
            ' stored.
            t_printer6 = value
            t_printer6.PrinterObject = Nothing
        End Set
    End Property

    Public ReadOnly Property Printers6() As VB6Printers
        Get
            ' Each thread gets its own printer collection.
            If t_internal_Printers6 Is Nothing Then
                t_internal_Printers6 = New VB6Printers()
            End If
            Return t_internal_Printers6
        End Get
    End Property

    Public ReadOnly Property Screen6() As VB6Screen
        Get
            If _screen6 Is Nothing Then
                _screen6 = New VB6Screen()
            End If
            Return _screen6
        End Get
    End Property

End Module
