' Declares grid setting constants as nested enums, covering alignment, resizing, scroll bars,
' sorting, mouse pointers and more. Each enum carries a VB6Object attribute whose string is
' "MSFlexGridLib." followed by the enum's own name. Every member has an explicit integer, so its
' number does not depend on declaration order. The class has no members of its own; other code
' imports it to use the enum members unqualified, as the alignment conversions do with
' AlignmentSettings.
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Public Class MSFlexGridLib

    <VB6Object("MSFlexGridLib.AlignmentSettings")> _
    Public Enum AlignmentSettings
        flexAlignLeftTop = 0        'Left-/Top-aligned 
        flexAlignLeftCenter = 1     'Left-/Center-aligned 
        flexAlignLeftBottom = 2     'Left-/Bottom-aligned 
        flexAlignCenterTop = 3      'Center-/Top-aligned 
        flexAlignCenterCenter = 4   'Center-/center-aligned 
        flexAlignCenterBottom = 5   'Center-/Bottom-aligned 
        flexAlignRightTop = 6       'Right-/Top-aligned 
        flexAlignRightCenter = 7    'Right-/Center-aligned 
        flexAlignRightBottom = 8    'Right-/Bottom-aligned 
        flexAlignGeneral = 9        'Standard. Text is left-, numbers are right-aligned. 
    End Enum

    <VB6Object("MSFlexGridLib.AllowUserResizeSettings")> _
    Public Enum AllowUserResizeSettings
        flexResizeNone = 0
        flexResizeColumns = 1
        flexResizeRows = 2
        flexResizeBoth = 3
    End Enum

    <VB6Object("MSFlexGridLib.AppearanceSettings")> _
    Public Enum AppearanceSettings
        flexFlat = 0
        flex3D = 1
    End Enum

    <VB6Object("MSFlexGridLib.BorderStyleSettings")> _
    Public Enum BorderStyleSettings
        flexBorderNone = 0
        flexBorderSingle = 1
    End Enum

    <VB6Object("MSFlexGridLib.FillStyleSettings")> _
    Public Enum FillStyleSettings
        flexFillSingle = 0
        flexFillRepeat = 1
    End Enum

    <VB6Object("MSFlexGridLib.FocusRectSettings")> _
    Public Enum FocusRectSettings
        flexFocusNone = 0
        flexFocusLight = 1
        flexFocusHeavy = 2
    End Enum

    <VB6Object("MSFlexGridLib.GridLineSettings")> _
    Public Enum GridLineSettings
        flexGridNone = 0
        flexGridFlat = 1
        flexGridInset = 2
        flexGridRaised = 3
    End Enum

    <VB6Object("MSFlexGridLib.HighLightSettings")> _
    Public Enum HighLightSettings
        flexHighlightNever = 0
        flexHighlightAlways = 1
        flexHighlightWithFocus = 2
    End Enum

    <VB6Object("MSFlexGridLib.MergeCellsSettings")> _
    Public Enum MergeCellsSettings
        flexMergeNever = 0
        flexMergeFree = 1
        flexMergeRestrictRows = 2
        flexMergeRestrictColumns = 3
        flexMergeRestrictAll = 4
    End Enum

    <VB6Object("MSFlexGridLib.MousePointerSettings")> _
    Public Enum MousePointerSettings
        flexDefault = 0
        flexArrow = 1
        flexCross = 2
        flexIBeam = 3
        flexIcon = 4
        flexSize = 5
        flexSizeNESW = 6
        flexSizeNS = 7
        flexSizeNWSE = 8
        flexSizeEW = 9
        flexUpArrow = 10
        flexHourglass = 11
        flexNoDrop = 12
        flexArrowHourGlass = 13
        flexArrowQuestion = 14
        flexSizeAll = 15
        flexCustom = 99
    End Enum

    <VB6Object("MSFlexGridLib.OLEDropConstants")> _
    Public Enum OLEDropConstants
        flexOLEDropNone = 0
        flexOLEDropManual = 1
    End Enum

    <VB6Object("MSFlexGridLib.PictureTypeSettings")> _
    Public Enum PictureTypeSettings
        flexPictureColor = 0
        flexPictureMonochrome = 1
    End Enum

    <VB6Object("MSFlexGridLib.ScrollBarsSettings")> _
    Public Enum ScrollBarsSettings
        flexScrollBarNone = 0
        flexScrollBarHorizontal = 1
        flexScrollBarVertical = 2
        flexScrollBarBoth = 3
    End Enum

    <VB6Object("MSFlexGridLib.SelectionModeSettings")> _
    Public Enum SelectionModeSettings
        flexSelectionFree = 0
        flexSelectionByRow = 1
        flexSelectionByColumn = 2
    End Enum

    <VB6Object("MSFlexGridLib.SortSettings")> _
    Public Enum SortSettings
        flexSortNone = 0
        flexSortGenericAscending = 1
        flexSortGenericDescending = 2
        flexSortNumericAscending = 3
        flexSortNumericDescending = 4
        flexSortStringNoCaseAscending = 5
        flexSortStringNoCaseDescending = 6
        flexSortStringAscending = 7
        flexSortStringDescending = 8
        flexSortCustom = 9
    End Enum

    <VB6Object("MSFlexGridLib.TextStyleSettings")> _
    Public Enum TextStyleSettings
        flexTextFlat = 0
        flexTextRaised = 1
        flexTextInset = 2
        flexTextRaisedLight = 3
        flexTextInsetLight = 4
    End Enum
End Class
