' Provides the data list control constants as enums nested in one class, reached as
' MSDataListLib.StyleConstants.dbcDropdownList. Each enum is tagged with a VB6Object attribute
' carrying the class and enum names. Apart from the negative drop-effect scroll flag, the enums
' are small choice lists numbered from 0.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Public Class MSDataListLib

    <VB6Object("MSDataListLib.ErrorConstants")>
    Public Enum ErrorConstants
        ''' <summary>
        ''' Every code here is a small number that MSComctlLib's error enum also uses, for example
        ''' 380 and 394. A raw number alone does not identify which of these enums it came from.
        ''' </summary>
        dblOutOfMemory = 7
        dblInvalidProcedureCall = 5
        dblGetNotSupported = 394
        dblInvalidPropertyValue = 380
        dblInvalidObjectUse = 425
        dblSetNotPermitted = 387
        dblExpectedAnArgument = 673
        dblWrongClipboardFormat = 461
        dblDataObjectLocked = 672
        dblDataNotSetForFormat = 676
        dblRecursiveOleDrag = 674
        dblFormatNotByteArray = 675
    End Enum

    <VB6Object("MSDataListLib.AppearanceConstants")>
    Public Enum AppearanceConstants
        dblFlat = 0
        dbl3D = 1
    End Enum

    <VB6Object("MSDataListLib.AreaConstants")>
    Public Enum AreaConstants
        dbcAreaButton = 0
        dbcAreaEdit = 1
        dbcAreaList = 2
    End Enum

    <VB6Object("MSDataListLib.ClipBoardConstants")>
    Public Enum ClipBoardConstants
        dblCFText = 1
        dblCFBitmap = 2
        dblCFMetafile = 3
        dblCFDIB = 8
        dblCFPalette = 9
        dblCFEMetafile = 14
        dblCFFiles = 15
        dblCFRTF = -16639
    End Enum

    <VB6Object("MSDataListLib.DragOverConstants")>
    Public Enum DragOverConstants
        dblEnter = 0
        dblLeave = 1
        dblOver = 2
    End Enum

    <VB6Object("MSDataListLib.MatchEntryConstants")>
    Public Enum MatchEntryConstants
        ''' <summary>
        ''' There are only two matching modes, so the default 0 of an unset variable is
        ''' dblBasicMatching.
        ''' </summary>
        dblBasicMatching = 0
        dblExtendedMatching = 1
    End Enum

    <VB6Object("MSDataListLib.MousePointerConstants")>
    Public Enum MousePointerConstants
        dblDefault = 0
        dblArrow = 1
        dblCross = 2
        dblIBeam = 3
        dblIcon = 4
        dblSize = 5
        dblSizeNESW = 6
        dblSizeNS = 7
        dblSizeNWSE = 8
        dblSizeEW = 9
        dblUpArrow = 10
        dblHourglass = 11
        dblNoDrop = 12
        dblArrowHourglass = 13
        dblArrowQuestion = 14
        dblSizeAll = 15
        dblCustom = 99
    End Enum

    <VB6Object("MSDataListLib.OLEDragConstants")>
    Public Enum OLEDragConstants
        dblOLEDragManual = 0
        dblOLEDragAutomatic = 1
    End Enum

    <VB6Object("MSDataListLib.OLEDropConstants")>
    Public Enum OLEDropConstants
        dblOLEDropNone = 0
        dblOLEDropManual = 1
    End Enum

    <VB6Object("MSDataListLib.OLEDropEffectConstants")>
    Public Enum OLEDropEffectConstants
        dblOLEDropEffectNone = 0
        dblOLEDropEffectCopy = 1
        dblOLEDropEffectMove = 2
        ''' <summary>
        ''' As in the other drop-effect enums, &amp;H80000000 is the Integer with only the sign bit
        ''' set (-2147483648). Or-ing it with dblOLEDropEffectCopy gives &amp;H80000001.
        ''' </summary>
        dblOLEDropEffectScroll = &H80000000
    End Enum

    <VB6Object("MSDataListLib.StyleConstants")>
    Public Enum StyleConstants
        ''' <summary>
        ''' Same numbering as ImageComboStyleConstants in MSComctlLib, with the simple combo at 1
        ''' between the two dropdown styles.
        ''' </summary>
        dbcDropdownCombo = 0
        dbcSimpleCombo = 1
        dbcDropdownList = 2
    End Enum


End Class
