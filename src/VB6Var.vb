' Exposes VB6-style built-in functions as shared members that each return a VB6Variant. Every
' member forwards its arguments unchanged to a matching helper in VB6VariantMethods or VB6Methods,
' or in one case to DateAndTime.DateAdd, and passes the result through VB6VariantMethods.CVar6. No
' state is kept between calls, so members can be called in any order.
Partial Public Class VB6Var

    ''' <summary>
    ''' Args is a plain array, not a ParamArray, so callers must build the argument list themselves
    ''' before calling.
    ''' </summary>
    Public Shared Function CallByName(obj As Object, ProcName As String, CallType As CallType, Args() As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.CallByName6(obj, ProcName, CallType, Args))
    End Function

    ''' <summary>
    ''' Choose(2, "a", "b", "c") hands Choose6 an index of 2 and a three-element array, and whatever
    ''' Choose6 picks is then wrapped by CVar6.
    ''' </summary>
    Public Shared Function Choose(index As Integer, ParamArray values As Object()) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6Methods.Choose6(index, values))
    End Function

    Public Shared Function Chr(obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Chr6(obj))
    End Function

    ''' <summary>
    ''' The optional obj lets CurDir be called with no argument, and that default goes to CurDir6
    ''' unchanged.
    ''' </summary>
    Public Shared Function CurDir(Optional obj As Object = "") As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.CurDir6(obj))
    End Function

    ''' <summary>
    ''' This overload binds when the interval is a DateInterval and the date is typed Date, and it
    ''' calls DateAndTime.DateAdd directly. The String overload below instead goes through DateAdd6,
    ''' which takes the date as Object.
    ''' </summary>
    Public Shared Function DateAdd(Interval As DateInterval, Number As Double, DateValue As Date) As VB6Variant
        Return VB6VariantMethods.CVar6(DateAndTime.DateAdd(Interval, Number, DateValue))
    End Function

    Public Shared Function DateAdd(Interval As String, Number As Double, DateValue As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.DateAdd6(Interval, Number, DateValue))
    End Function

    ''' <summary>
    ''' Both DateDiff overloads default to Sunday as first day of week and the week holding January
    ''' 1 as first week. They forward those settings with the interval to DateDiff6, and a String
    ''' interval with Object dates binds to the second overload.
    ''' </summary>
    Public Shared Function DateDiff(Interval As DateInterval, Date1 As Date, Date2 As Date, _
                                Optional DayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, _
                                Optional WeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.DateDiff6(Interval, Date1, Date2, DayOfWeek, WeekOfYear))
    End Function

    Public Shared Function DateDiff(Interval As String, Date1 As [Object], Date2 As [Object], _
                                Optional DayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, _
                                Optional WeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.DateDiff6(Interval, Date1, Date2, DayOfWeek, WeekOfYear))
    End Function

    ''' <summary>
    ''' The two DatePart overloads name their optional parameters differently, FirstDayOfWeekValue
    ''' here and DayOfWeek below. Calls using named arguments must match the overload they bind to.
    ''' </summary>
    Public Shared Function DatePart(Interval As DateInterval, DateValue As Date, _
                                Optional FirstDayOfWeekValue As FirstDayOfWeek = FirstDayOfWeek.Sunday, _
                                Optional FirstWeekOfYearValue As FirstWeekOfYear = FirstWeekOfYear.Jan1) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.DatePart6(Interval, DateValue, FirstDayOfWeekValue, FirstWeekOfYearValue))
    End Function

    Public Shared Function DatePart(Interval As String, DateValue As [Object], _
                                Optional DayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, _
                                Optional WeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.DatePart6(Interval, DateValue, DayOfWeek, WeekOfYear))
    End Function

    Public Shared Function Environ(obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Environ6(obj))
    End Function

    Public Shared Function Fix(obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Fix6(obj))
    End Function

    Public Shared Function Hex(obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Hex6(obj))
    End Function

    ''' <summary>
    ''' As with any function argument, trueValue and falseValue are both evaluated by the caller
    ''' before IIf runs, whatever expression is. Side effects in either branch always happen.
    ''' </summary>
    Public Shared Function IIf(expression As Boolean, trueValue As Object, falseValue As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6Methods.IIf6(expression, trueValue, falseValue))
    End Function

    Public Shared Function Int(obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Int6(obj))
    End Function

    Public Shared Function LCase(obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.LCase6(obj))
    End Function

    ''' <summary>
    ''' length stays an Object here, so any conversion or range check on it is left to Left6, as it
    ''' is to Right6 below.
    ''' </summary>
    Public Shared Function Left(obj As Object, length As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Left6(obj, length))
    End Function

    Public Shared Function LTrim(obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.LTrim6(obj))
    End Function

    ''' <summary>
    ''' This two-argument form passes no length to Mid6, so the three-argument overload below is the
    ''' only way to limit the result's size.
    ''' </summary>
    Public Shared Function Mid(obj As Object, start As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Mid6(obj, start))
    End Function

    Public Shared Function Mid(obj As Object, start As Object, length As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Mid6(obj, start, length))
    End Function

    Public Shared Function Oct(obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Oct6(obj))
    End Function

    Public Shared Function Right(obj As Object, length As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Right6(obj, length))
    End Function

    Public Shared Function RTrim(obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.RTrim6(obj))
    End Function

    Public Shared Function Space(obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Space6(obj))
    End Function

    Public Shared Function Trim(obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.Trim6(obj))
    End Function

    Public Shared Function UCase(obj As Object) As VB6Variant
        Return VB6VariantMethods.CVar6(VB6VariantMethods.UCase6(obj))
    End Function
End Class
