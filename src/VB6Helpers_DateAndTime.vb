' Maps the VB6 date and time functions onto VB6VariantMethods, VB6Support, the DateConst parser
' and Microsoft.VisualBasic.DateAndTime. Overloads taking DateInterval and Date keep typed
' arguments. The String and Object overloads accept loosely typed input and hand it on unchanged.
' The component getters narrow DateAndTime's Integer results to Short, and the settable properties
' read or change the system clock through DateAndTime.
Partial Public Class VB6Helpers

#Region " Date and time "

#Region " Date/Time Functions "

    Public Shared Function DateAdd(ByVal Interval As DateInterval, ByVal Number As Double, ByVal DateValue As Date) As Date
      Return VB6VariantMethods.DateAdd6(Interval, Number, DateValue)
    End Function

    Public Shared Function DateAdd(ByVal Interval As String, ByVal Number As Double, ByVal DateValue As Object) As Date
      Return VB6VariantMethods.DateAdd6(Interval, Number, DateValue)
    End Function

    Public Shared Function DateDiff(ByVal interval As DateInterval, ByVal date1 As Date, ByVal date2 As Date, Optional ByVal firstDayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, Optional ByVal firstWeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Long
      Return VB6VariantMethods.DateDiff6(interval, date1, date2, firstDayOfWeek, firstWeekOfYear)
    End Function

    Public Shared Function DateDiff(ByVal interval As String, ByVal date1 As Object, ByVal date2 As Object, Optional ByVal firstDayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, Optional ByVal firstWeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Long
      Return VB6VariantMethods.DateDiff6(interval, date1, date2, firstDayOfWeek, firstWeekOfYear)
    End Function

    Public Shared Function DatePart(ByVal interval As DateInterval, ByVal dateValue As Date, Optional ByVal firstDayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, Optional ByVal firstWeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Integer
      Return VB6VariantMethods.DatePart6(interval, dateValue, firstDayOfWeek, firstWeekOfYear)
    End Function

    Public Shared Function DatePart(ByVal interval As String, ByVal dateValue As Object, Optional ByVal firstDayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, Optional ByVal firstWeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As Integer
      Return VB6VariantMethods.DatePart6(interval, dateValue, firstDayOfWeek, firstWeekOfYear)
    End Function

    ''' <summary>
    ''' DateAndTime.DateSerial carries out-of-range parts into the neighbouring unit. For example,
    ''' DateSerial(2020, 13, 1) is 1 January 2021 and DateSerial(2020, 3, 0) is 29 February 2020.
    ''' </summary>
    Public Shared Function DateSerial(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer) As Date
      Return DateAndTime.DateSerial(year, month, day)
    End Function

    Public Shared Function DateToDouble(ByVal value As Date) As Double
      Return VB6Support.DateToDouble6(value)
    End Function

    Public Shared Function DateToDouble(ByVal value As Object) As Double
      ' Strings go through DateConst, which parses month/day/year with the en-US culture and
      ' yields EmptyDate when parsing fails. So "1/2/2000" means 2 January whatever the machine's
      ' culture. Other types reach DateToDouble6 as they are.
      If TypeOf value Is String Then
        Return VB6Support.DateToDouble6(DateConst(CStr(value)))
      End If
      Return VB6Support.DateToDouble6(value)
    End Function

    Public Shared Function DateToDouble(ByVal value As String) As Double
      ' Same string path as the Object overload above, so culture settings don't affect how the
      ' text is read.
      Return VB6Support.DateToDouble6(DateConst(value))
    End Function

    Public Shared Function DateToInt(ByVal value As Date) As Integer
      ' [CInt] in brackets calls this class's CInt(Object), not the language keyword, and that
      ' method ends in the keyword's banker's rounding: 2.5 gives 2, 3.5 gives 4 and 2.6 gives 3.
      Return [CInt](DateToDouble(value))
    End Function

    Public Shared Function DateToInt(ByVal value As Object) As Integer
      Return [CInt](DateToDouble(value))
    End Function

    Public Shared Function DateToInt(ByVal value As String) As Integer
      Return [CInt](DateToDouble(value))
    End Function

    Public Shared Function DateValue(ByVal [date] As String) As Date
      Return DateAndTime.DateValue([date])
    End Function

    Public Shared Function DoubleToDate(ByVal value As Double) As Date
      Return VB6Support.DoubleToDate6(value)
    End Function

    Public Shared Function DoubleToDate(ByVal value As Object) As Date
      Return VB6Support.DoubleToDate6(value)
    End Function

    Public Shared Function Day(ByVal dateValue As Date) As Short
      ' DateAndTime component values always fit in Short (day 1–31, hour 0–23, month 1–12, year
      ' 1–9999), so these CShort calls cannot overflow.
      Return CShort(DateAndTime.Day(dateValue))
    End Function

    Public Shared Function Hour(ByVal dateValue As Date) As Short
      Return CShort(DateAndTime.Hour(dateValue))
    End Function

    Public Shared Function Minute(ByVal dateValue As Date) As Short
      Return CShort(DateAndTime.Minute(dateValue))
    End Function

    Public Shared Function Month(ByVal dateValue As Date) As Short
      Return CShort(DateAndTime.Month(dateValue))
    End Function

    Public Shared Function MonthName(ByVal month As Integer, Optional ByVal abbreviate As Boolean = False) As String
      Return DateAndTime.MonthName(month, abbreviate)
    End Function

    Public Shared Function Second(ByVal dateValue As Date) As Short
      Return CShort(DateAndTime.Second(dateValue))
    End Function

    Public Shared Function TimeSerial(ByVal hour As Integer, ByVal minute As Integer, ByVal second As Integer) As Date
      Return DateAndTime.TimeSerial(hour, minute, second)
    End Function

    Public Shared Function TimeValue(ByVal time As String) As Date
      Return DateAndTime.TimeValue(time)
    End Function

    Public Shared Function Weekday(ByVal dateValue As Date, Optional ByVal firstDayOfWeek As Integer = 1) As Short
      ' firstDayOfWeek is a plain Integer here; 1 matches FirstDayOfWeek.Sunday.
      Return VB6Support.Weekday6(dateValue, firstDayOfWeek)
    End Function

    Public Shared Function WeekdayName(ByVal weekday As Integer, Optional ByVal abbreviate As Boolean = False, Optional ByVal firstDayOfWeek As FirstDayOfWeek = FirstDayOfWeek.System) As String
      ' Unlike Weekday, the default here is FirstDayOfWeek.System, so which name weekday 1 gives
      ' depends on the machine's settings.
      Return DateAndTime.WeekdayName(weekday, abbreviate, firstDayOfWeek)
    End Function

    Public Shared Function Year(ByVal dateValue As Date) As Short
      Return CShort(DateAndTime.Year(dateValue))
    End Function

#End Region

#Region " Date/Time Properties "

    Public Shared Property DateString() As String
      Get
        Return DateAndTime.DateString
      End Get
      Set(ByVal value As String)
        ' Assigning DateString, TimeOfDay, TimeString or Today changes the system clock through
        ' DateAndTime, not a value local to this program, and needs the rights to do so.
        DateAndTime.DateString = value
      End Set
    End Property

    ''' <summary>
    ''' Now is read-only here; the clock is moved through Today and TimeOfDay instead.
    ''' </summary>
    Public Shared ReadOnly Property Now() As Date
      Get
        Return DateAndTime.Now
      End Get
    End Property

    Public Shared Property TimeOfDay() As Date
      Get
        Return DateAndTime.TimeOfDay
      End Get
      Set(ByVal value As Date)
        DateAndTime.TimeOfDay = value
      End Set
    End Property

    Public Shared Property TimeString() As String
      Get
        Return DateAndTime.TimeString
      End Get
      Set(ByVal value As String)
        DateAndTime.TimeString = value
      End Set
    End Property

    Public Shared Property Today() As Date
      Get
        Return DateAndTime.Today
      End Get
      Set(ByVal value As Date)
        DateAndTime.Today = value
      End Set
    End Property

#End Region

#End Region

  End Class
