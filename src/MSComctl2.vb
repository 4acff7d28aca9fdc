' Gathers the constants of the second common controls library as enums nested in one class,
' reached as MSComCtl2.DayConstants.mvwMonday. Each enum is tagged with a VB6Object attribute
' naming the class and the enum. System.Windows.Forms is imported, yet inside this class an
' unqualified BorderStyle resolves to the nested enum, not to the Windows Forms type.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Public Class MSComCtl2

    '========================
    'Enums for MSComCtl2
    '========================

    <VB6Object("MSComCtl2.ErrorConstants")>
    Public Enum ErrorConstants
        ''' <summary>
        ''' Control codes occupy 35750 to 35761 and 35770 to 35789, leaving 35762 to 35769 unused.
        ''' The small codes after them, such as 380 and 394, reuse numbers found in the other
        ''' libraries' error enums.
        ''' </summary>
        cc2InconsistentObject = 35750
        cc2ErrorDuringSet = 35751
        cc2ErrorOpeningVideo = 35752
        cc2ErrorPlayingVideo = 35753
        cc2NoValidBuddyCtl = 35754
        cc2VideoNotOpen = 35755
        cc2AutoBuddyNotSet = 35756
        cc2ErrorStoppingVideo = 35757
        cc2ErrorClosingVideo = 35758
        cc2CantStopAutoPlay = 35759
        cc2BuddyNotASibling = 35760
        cc2NoUpDownAsBuddy = 35761
        cc2InvalidRange = 35770
        cc2InvalidMaxDate = 35771
        cc2InvalidMinDate = 35772
        cc2DateOutOfRange = 35773
        cc2InvalidMaxDateMin = 35774
        cc2InvalidMinDateMax = 35775
        cc2InvalidRowColValue = 35776
        cc2InvalidRowColTotal = 35777
        cc2MonthViewError = 35778
        cc2SetDayMultiSelectOn = 35779
        cc2SetDayOfWeekMultiSelectOn = 35780
        cc2SetMonthMultiSelectOn = 35781
        cc2SetWeekMultiSelectOn = 35782
        cc2SetYearMultiSelectOn = 35783
        cc2SetMaxSelCountMultiSelectOff = 35784
        cc2SetSelEndMultiSelectOff = 35785
        cc2SetSelStartMultiSelectOff = 35786
        cc2NullValueNotAllowed = 35787
        cc2DTPickerError = 35788
        cc2ScrollValueOutOfRange = 35789
        cc2InvalidProcedureCall = 5
        cc2GetNotSupported = 394
        cc2SetNotSupportedAtRuntime = 382
        cc2SetNotSupported = 383
        cc2InvalidPropertyValue = 380
        cc2InvalidObjectUse = 425
        cc2ExpectedAnArgument = 673
        cc2FileNotFound = 53
        cc2BadFileNameOrNumber = 52
        cc2WrongClipboardFormat = 461
        cc2DataObjectLocked = 672
        cc2DataNotSetForFormat = 676
        cc2RecursiveOleDrag = 674
        cc2FormatNotByteArray = 675
    End Enum

    <VB6Object("MSComCtl2.AlignmentConstants")>
    Public Enum AlignmentConstants
        cc2AlignmentLeft = 0
        cc2AlignmentRight = 1
    End Enum

    <VB6Object("MSComCtl2.AppearanceConstants")>
    Public Enum AppearanceConstants
        cc2Flat = 0
        cc23D = 1
    End Enum

    <VB6Object("MSComCtl2.ArrowsConstants")>
    Public Enum ArrowsConstants
        cc2Both = 0
        cc2LeftUp = 1
        cc2RightDown = 2
    End Enum

    <VB6Object("MSComCtl2.BackStyleConstants")>
    Public Enum BackStyleConstants
        cc2BackstyleTransparent = 0
        cc2BackstyleOpaque = 1
    End Enum

    <VB6Object("MSComCtl2.BorderStyle")>
    Public Enum BorderStyle
        cc2None = 0
        cc2FixedSingle = 1
    End Enum

    <VB6Object("MSComCtl2.ClipBoardConstants")>
    Public Enum ClipBoardConstants
        cc2CFText = 1
        cc2CFBitmap = 2
        cc2CFMetafile = 3
        cc2CFDIB = 8
        cc2CFPalette = 9
        cc2CFEMetafile = 14
        cc2CFFiles = 15
        ''' <summary>
        ''' cc2CFRTF is negative (-16639) while the other formats are small positives, so validating
        ''' a format with a positive range would reject it.
        ''' </summary>
        cc2CFRTF = -16639
    End Enum

    <VB6Object("MSComCtl2.DayConstants")>
    Public Enum DayConstants
        ''' <summary>
        ''' Days run from 1 (Sunday) to 7 (Saturday), so the default 0 is not a member. In
        ''' System.DayOfWeek Sunday is 0, so converting needs +1: DayOfWeek.Monday (1) maps to
        ''' mvwMonday (2).
        ''' </summary>
        mvwSunday = 1
        mvwMonday = 2
        mvwTuesday = 3
        mvwWednesday = 4
        mvwThursday = 5
        mvwFriday = 6
        mvwSaturday = 7
    End Enum

    <VB6Object("MSComCtl2.DragOverConstants")>
    Public Enum DragOverConstants
        cc2Enter = 0
        cc2Leave = 1
        cc2Over = 2
    End Enum

    <VB6Object("MSComCtl2.FlatScrollBarAppearanceConstants")>
    Public Enum FlatScrollBarAppearanceConstants
        fsbTrack3D = 2
        fsbFlat = 1
        fsb3D = 0
    End Enum

    <VB6Object("MSComCtl2.FormatConstant")>
    Public Enum FormatConstant
        dtpLongDate = 0
        dtpShortDate = 1
        dtpTime = 2
        dtpCustom = 3
    End Enum

    <VB6Object("MSComCtl2.MonthConstants")>
    Public Enum MonthConstants
        ''' <summary>
        ''' Months run from 1 to 12, the same range as DateTime.Month, so a Month value casts
        ''' directly with no offset.
        ''' </summary>
        mvwJanuary = 1
        mvwFebruary = 2
        mvwMarch = 3
        mvwApril = 4
        mvwMay = 5
        mvwJune = 6
        mvwJuly = 7
        mvwAugust = 8
        mvwSeptember = 9
        mvwOctober = 10
        mvwNovember = 11
        mvwDecember = 12
    End Enum

    <VB6Object("MSComCtl2.MonthViewHitTestAreas")>
    Public Enum MonthViewHitTestAreas
        ''' <summary>
        ''' Members are listed out of numeric order, but together they use each value from 0 to 12
        ''' exactly once. Any hit-test result in that range therefore maps to one name.
        ''' </summary>
        mvwNoWhere = 6
        mvwTitleBtnPrev = 9
        mvwTitleBtnNext = 8
        mvwTitleMonth = 10
        mvwTitleYear = 11
        mvwCalendarDay = 4
        mvwCalendarWeekNum = 5
        mvwCalendarDate = 1
        mvwCalendarDatePrev = 3
        mvwCalendarDateNext = 2
        mvwTodayLink = 12
        mvwTitleBack = 7
        mvwCalendarBack = 0
    End Enum

    <VB6Object("MSComCtl2.MousePointerConstants")>
    Public Enum MousePointerConstants
        ''' <summary>
        ''' Values 0 to 15 are contiguous and cc2Custom jumps to 99, so a 0 to 15 range check leaves
        ''' out the custom pointer.
        ''' </summary>
        cc2Default = 0
        cc2Arrow = 1
        cc2Cross = 2
        cc2IBeam = 3
        cc2Icon = 4
        cc2Size = 5
        cc2SizeNESW = 6
        cc2SizeNS = 7
        cc2SizeNWSE = 8
        cc2SizeEW = 9
        cc2UpArrow = 10
        cc2Hourglass = 11
        cc2NoDrop = 12
        cc2ArrowHourglass = 13
        cc2ArrowQuestion = 14
        cc2SizeAll = 15
        cc2Custom = 99
    End Enum

    <VB6Object("MSComCtl2.OLEDropConstants")>
    Public Enum OLEDropConstants
        cc2OLEDropNone = 0
        cc2OLEDropManual = 1
    End Enum

    <VB6Object("MSComCtl2.OLEDropEffectConstants")>
    Public Enum OLEDropEffectConstants
        cc2OLEDropEffectNone = 0
        cc2OLEDropEffectCopy = 1
        cc2OLEDropEffectMove = 2
        ''' <summary>
        ''' In Visual Basic, &amp;H80000000 is an Integer literal with only the sign bit set, so
        ''' this member is -2147483648. Or leaves the low bits intact: cc2OLEDropEffectCopy Or
        ''' cc2OLEDropEffectScroll is &amp;H80000001, and any value holding this bit is negative.
        ''' </summary>
        cc2OLEDropEffectScroll = &H80000000
    End Enum

    <VB6Object("MSComCtl2.OrientationConstants")>
    Public Enum OrientationConstants
        ''' <summary>
        ''' Here vertical is 0 and horizontal is 1, the reverse of OrientationConstants in
        ''' MSComctlLib, so a raw number moved between the two enums swaps the orientation.
        ''' </summary>
        cc2OrientationVertical = 0
        cc2OrientationHorizontal = 1
    End Enum

End Class
