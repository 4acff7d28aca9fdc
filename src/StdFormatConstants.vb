''' <summary>
''' The constant sets of the data format library. The classes of that library are VB6StdDataFormat
''' and its companions in StdFormat.vb.
''' </summary>
Public Class StdFormat

    ''' <summary>
    ''' VB6StdDataFormat handles fmtGeneral, fmtCustom, fmtCheckbox and fmtBoolean itself.
    ''' </summary>
    <VB6Object("StdFormat.FormatType")>
    Public Enum FormatType
        fmtGeneral = 0
        fmtCustom = 1
        fmtPicture = 2
        fmtObject = 3
        fmtCheckbox = 4
        fmtBoolean = 5
        fmtBytes = 6
    End Enum

    ''' <summary>
    ''' Same numbers as the FirstDayOfWeek argument of Format: 0 uses the system setting, Sunday is 1.
    ''' </summary>
    <VB6Object("StdFormat.FirstDayOfWeek")>
    Public Enum FirstDayOfWeek
        fmtDayUseSystem = 0
        fmtSunday = 1
        fmtMonday = 2
        fmtTuesday = 3
        fmtWednesday = 4
        fmtThursday = 5
        fmtFriday = 6
        fmtSaturday = 7
    End Enum

    <VB6Object("StdFormat.FirstWeekOfYear")>
    Public Enum FirstWeekOfYear
        fmtWeekUseSystem = 0
        fmtFirstJan1 = 1
        fmtFirstFourDays = 2
        fmtFirstFullWeek = 3
    End Enum

End Class
