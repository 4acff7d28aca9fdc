' Supplies the masked edit control's constants as enums nested in one class, reached as
' MSMask.ClipModeConstants.mskExcludeLiterals. Each enum is tagged with a VB6Object attribute
' whose text is the class name, a dot and the enum name.
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Public Class MSMask

    <VB6Object("MSMask.ErrorConstants")>
    Public Enum ErrorConstants
        ''' <summary>
        ''' Every code is a small number that the other libraries' error enums also use. The members
        ''' are listed in alphabetical order of name, not by value.
        ''' </summary>
        mskDataNotSetForFormat = 676
        mskDataObjectLocked = 672
        mskExpectedAnArgument = 673
        mskFormatNotByteArray = 675
        mskGetNotSupported = 394
        mskInvalidObjectUse = 425
        mskInvalidProcedureCall = 5
        mskInvalidPropertyValue = 380
        mskRecursiveOleDrag = 674
        mskSetNotSupported = 383
        mskWrongClipboardFormat = 461
    End Enum

    <VB6Object("MSMask.AppearanceConstants")>
    Public Enum AppearanceConstants
        mskFlat = 0
        mskThreeD = 1
    End Enum

    <VB6Object("MSMask.BorderStyleConstants")>
    Public Enum BorderStyleConstants
        mskNone = 0
        mskFixedSingle = 1
    End Enum

    <VB6Object("MSMask.ClipBoardConstants")>
    Public Enum ClipBoardConstants
        mskCFText = 1
        mskCFBitmap = 2
        mskCFMetafile = 3
        mskCFDIB = 8
        mskCFPalette = 9
        mskCFEMetafile = 14
        mskCFFiles = 15
        mskCFRTF = -16639
    End Enum

    <VB6Object("MSMask.ClipModeConstants")>
    Public Enum ClipModeConstants
        ''' <summary>
        ''' mskIncludeLiterals is 0, so a variable of this type that was never assigned means
        ''' literals are included.
        ''' </summary>
        mskIncludeLiterals = 0
        mskExcludeLiterals = 1
    End Enum

    <VB6Object("MSMask.DragOverConstants")>
    Public Enum DragOverConstants
        mskEnter = 0
        mskLeave = 1
        mskOver = 2
    End Enum

    <VB6Object("MSMask.FormatConstants")>
    Public Enum FormatConstants
        ''' <summary>
        ''' The twelve formats are numbered 0 to 11 without gaps, so a range check of 0 to 11
        ''' validates a value.
        ''' </summary>
        mskDefaultFormat = 0
        mskZero = 1
        mskFloatInteger = 2
        mskPercent = 3
        mskExponential = 4
        mskc = 5
        mskdddddd = 6
        mskddmmyy = 7
        mskddddd = 8
        mskttttt = 9
        mskhhmmAMPM = 10
        mskhhmm = 11
    End Enum

    <VB6Object("MSMask.MousePointerConstants")>
    Public Enum MousePointerConstants
        mskDefault = 0
        mskArrow = 1
        mskCross = 2
        mskIBeam = 3
        mskIcon = 4
        mskSize = 5
        mskSizeNESW = 6
        mskSizeNS = 7
        mskSizeNWSE = 8
        mskSizeEW = 9
        mskUpArrow = 10
        mskHourglass = 11
        mskNoDrop = 12
        mskArrowHourglass = 13
        mskArrowQuestion = 14
        mskSizeAll = 15
        mskCustom = 99
    End Enum

    <VB6Object("MSMask.OLEDragConstants")>
    Public Enum OLEDragConstants
        mskOLEDragManual = 0
        mskOLEDragAutomatic = 1
    End Enum

    <VB6Object("MSMask.OLEDropConstants")>
    Public Enum OLEDropConstants
        mskOLEDropNone = 0
        mskOLEDropManual = 1
        ''' <summary>
        ''' mskOLEDropAutomatic (2) has no counterpart in the OLEDropConstants enums of the other
        ''' files, which stop at manual (1). Casting 2 into one of those gives an unnamed value.
        ''' </summary>
        mskOLEDropAutomatic = 2
    End Enum

    <VB6Object("MSMask.OLEDropEffectConstants")>
    Public Enum OLEDropEffectConstants
        mskOLEDropEffectNone = 0
        mskOLEDropEffectCopy = 1
        mskOLEDropEffectMove = 2
        ''' <summary>
        ''' &amp;H80000000 is an Integer with only the sign bit set, so this member is -2147483648.
        ''' It combines with the copy and move bits by Or, for example mskOLEDropEffectMove Or
        ''' mskOLEDropEffectScroll is &amp;H80000002.
        ''' </summary>
        mskOLEDropEffectScroll = &H80000000
    End Enum

End Class
