' Defines the main common controls constants as enums nested in one class, reached as
' MSComctlLib.TreeStyleConstants.tvwTreelinesText. Each enum is tagged with a VB6Object attribute
' whose text joins the class and enum names. Most enums are plain choice lists numbered from 0.
' Some share values with enums in the other files, while others number the same idea differently.
' Casting a number between such enums is only sound where their numbering matches, and converting
' by name is safer elsewhere.
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Public Class MSComctlLib

    '========================
    'Enums for MSComctlLib
    '========================

    <VB6Object("MSComctlLib.ErrorConstants")>
    Public Enum ErrorConstants
        ''' <summary>
        ''' Control codes sit between 35600 and 35619, with some numbers in that span unused, and
        ''' ccCircularReference is 35700. The remaining codes reuse small numbers, such as 5, 380
        ''' and 394, that also appear in the other libraries' error enums.
        ''' </summary>
        ccIndexOutOfBounds = 35600
        ccElemNotFound = 35601
        ccNonUniqueKey = 35602
        ccInvalidKey = 35603
        ccCol1MustBeLeftAligned = 35604
        ccElemNotPartOfCollection = 35605
        ccCollectionChangedDuringEnum = 35606
        ccMissingRequiredArg = 35607
        ccExpectedAnArgument = 673
        ccBadObjectReference = 35610
        ccReadOnlyIfHasImages = 35611
        ccImageListMustBeInitialized = 35613
        ccWouldIntroduceCycle = 35614
        ccNotSameSize = 35615
        ccMaxPanelsExceeded = 35616
        ccImageListLocked = 35617
        ccMaxButtonsExceeded = 35619
        ccCircularReference = 35700
        ccInvalidPropertyValue = 380
        ccInvalidProcedureCall = 5
        ccInvalidObjectUse = 425
        ccWrongClipboardFormat = 461
        ccInvalidPicture = 481
        ccDataObjectLocked = 672
        ccDataNotSetForFormat = 676
        ccRecursiveOleDrag = 674
        ccFormatNotByteArray = 675
        ccInvalidSafeModeProcCall = 680
        ccSetNotPermitted = 387
        ccObjectVariableNotSet = 91
        ccTypeMismatch = 13
        ccOutOfMemory = 7
        ccGetNotSupported = 394
        ccSetNotSupported = 383
        ccSetNotSupportedAtRuntime = 382

    End Enum

    <VB6Object("MSComctlLib.AppearanceConstants")>
    Public Enum AppearanceConstants
        ccFlat = 0
        cc3D = 1
    End Enum

    <VB6Object("MSComctlLib.BorderStyleConstants")>
    Public Enum BorderStyleConstants
        ccNone = 0
        ccFixedSingle = 1
    End Enum

    <VB6Object("MSComctlLib.ButtonStyleConstants")>
    Public Enum ButtonStyleConstants
        tbrDefault = 0
        tbrCheck = 1
        tbrButtonGroup = 2
        tbrSeparator = 3
        tbrPlaceholder = 4
        tbrDropdown = 5
    End Enum

    <VB6Object("MSComctlLib.ClipBoardConstants")>
    Public Enum ClipBoardConstants
        ccCFText = 1
        ccCFBitmap = 2
        ccCFMetafile = 3
        ccCFDIB = 8
        ccCFPalette = 9
        ccCFEMetafile = 14
        ccCFFiles = 15
        ''' <summary>
        ''' ccCFRTF is the one negative format code here, -16639. Every ClipBoardConstants enum in
        ''' these files gives its RTF member the same number.
        ''' </summary>
        ccCFRTF = -16639
    End Enum

    <VB6Object("MSComctlLib.DragOverConstants")>
    Public Enum DragOverConstants
        ''' <summary>
        ''' The names are lower case, but Visual Basic names are not case-sensitive, so
        ''' MSComctlLib.DragOverConstants.ccEnter refers to ccenter.
        ''' </summary>
        ccenter = 0
        ccleave = 1
        ccover = 2
    End Enum

    <VB6Object("MSComctlLib.ImageComboStyleConstants")>
    Public Enum ImageComboStyleConstants
        ''' <summary>
        ''' Declared out of order: dropdown combo is 0, simple combo is 1 and dropdown list is 2.
        ''' This matches StyleConstants in MSDataListLib, so values cast between those two enums
        ''' keep their meaning.
        ''' </summary>
        ImgCboSimpleCombo = 1
        ImgCboDropdownCombo = 0
        ImgCboDropdownList = 2
    End Enum

    <VB6Object("MSComctlLib.ImageDrawConstants")>
    Public Enum ImageDrawConstants
        imlNormal = 0
        imlTransparent = 1
        imlSelected = 2
        imlFocus = 3
    End Enum

    <VB6Object("MSComctlLib.LabelEditConstants")>
    Public Enum LabelEditConstants
        ''' <summary>
        ''' tvwAutomatic and tvwManual have the same values, 0 and 1, as lvwAutomatic and lvwManual
        ''' in ListLabelEditConstants. They are still separate types, so under Option Strict On
        ''' assigning one to the other needs an explicit conversion.
        ''' </summary>
        tvwAutomatic = 0
        tvwManual = 1
    End Enum

    <VB6Object("MSComctlLib.ListArrangeConstants")>
    Public Enum ListArrangeConstants
        lvwNone = 0
        lvwAutoLeft = 1
        lvwAutoTop = 2
    End Enum

    <VB6Object("MSComctlLib.ListColumnAlignmentConstants")>
    Public Enum ListColumnAlignmentConstants
        lvwColumnLeft = 0
        lvwColumnRight = 1
        lvwColumnCenter = 2
    End Enum

    <VB6Object("MSComctlLib.ListFindItemHowConstants")>
    Public Enum ListFindItemHowConstants
        lvwWhole = 0
        lvwPartial = 1
    End Enum

    <VB6Object("MSComctlLib.ListFindItemWhereConstants")>
    Public Enum ListFindItemWhereConstants
        lvwText = 0
        lvwSubItem = 1
        lvwTag = 2
    End Enum


    <VB6Object("MSComctlLib.ListLabelEditConstants")>
    Public Enum ListLabelEditConstants
        lvwAutomatic = 0
        lvwManual = 1

    End Enum

    <VB6Object("MSComctlLib.ListPictureAlignmentConstants")>
    Public Enum ListPictureAlignmentConstants
        lvwTopLeft = 0
        lvwTopRight = 1
        lvwBottomLeft = 2
        lvwBottomRight = 3
        lvwCenter = 4
        lvwTile = 5
    End Enum

    <VB6Object("MSComctlLib.ListSortOrderConstants")>
    Public Enum ListSortOrderConstants
        lvwAscending = 0
        lvwDescending = 1
    End Enum

    <VB6Object("MSComctlLib.ListTextBackgroundConstants")>
    Public Enum ListTextBackgroundConstants
        lvwTransparent = 0
        lvwOpaque = 1
    End Enum

    <VB6Object("MSComctlLib.ListViewConstants")>
    Public Enum ListViewConstants
        ''' <summary>
        ''' The four views are numbered 0 to 3. Any other Integer can still be stored in a variable
        ''' of this type, so Enum.IsDefined or a range check is needed to reject it.
        ''' </summary>
        lvwIcon = 0
        lvwSmallIcon = 1
        lvwList = 2
        lvwReport = 3
    End Enum

    <VB6Object("MSComctlLib.MousePointerConstants")>
    Public Enum MousePointerConstants
        ''' <summary>
        ''' As in the other pointer enums, 0 to 15 are contiguous and ccCustom jumps to 99.
        ''' </summary>
        ccDefault = 0
        ccArrow = 1
        ccCross = 2
        ccIBeam = 3
        ccIcon = 4
        ccSize = 5
        ccSizeNESW = 6
        ccSizeNS = 7
        ccSizeNWSE = 8
        ccSizeEW = 9
        ccUpArrow = 10
        ccHourglass = 11
        ccNoDrop = 12
        ccArrowHourglass = 13
        ccArrowQuestion = 14
        ccSizeAll = 15
        ccCustom = 99
    End Enum

    <VB6Object("MSComctlLib.OLEDragConstants")>
    Public Enum OLEDragConstants
        ccOLEDragManual = 0
        ccOLEDragAutomatic = 1
    End Enum

    <VB6Object("MSComctlLib.OLEDropConstants")>
    Public Enum OLEDropConstants
        ccoledropnone = 0
        ccoledropmanual = 1
    End Enum

    <VB6Object("MSComctlLib.OLEDropEffectConstants")>
    Public Enum OLEDropEffectConstants
        ccoledropeffectnone = 0
        ccoledropeffectcopy = 1
        ccoledropeffectmove = 2
        ''' <summary>
        ''' &amp;H80000000 is an Integer with only the sign bit set, so ccoledropeffectscroll is
        ''' -2147483648 and ccoledropeffectmove Or ccoledropeffectscroll is &amp;H80000002.
        ''' </summary>
        ccoledropeffectscroll = &H80000000
    End Enum

    <VB6Object("MSComctlLib.OrientationConstants")>
    Public Enum OrientationConstants
        ''' <summary>
        ''' Here horizontal is 0 and vertical is 1, the opposite of MSComCtl2.OrientationConstants.
        ''' Casting cc2OrientationVertical (0) to this type yields ccOrientationHorizontal.
        ''' </summary>
        ccOrientationVertical = 1
        ccOrientationHorizontal = 0
    End Enum


    <VB6Object("MSComctlLib.PanelAlignmentConstants")>
    Public Enum PanelAlignmentConstants
        sbrLeft = 0
        sbrCenter = 1
        sbrRight = 2
    End Enum

    <VB6Object("MSComctlLib.PanelAutoSizeConstants")>
    Public Enum PanelAutoSizeConstants
        sbrNoAutoSize = 0
        sbrSpring = 1
        sbrContents = 2
    End Enum

    <VB6Object("MSComctlLib.PanelBevelConstants")>
    Public Enum PanelBevelConstants
        sbrNoBevel = 0
        sbrInset = 1
        sbrRaised = 2
    End Enum

    <VB6Object("MSComctlLib.PanelStyleConstants")>
    Public Enum PanelStyleConstants
        ''' <summary>
        ''' Panel styles run from 0 to 7 without gaps, so a 0 to 7 range check is enough to validate
        ''' a value.
        ''' </summary>
        sbrText = 0
        sbrCaps = 1
        sbrNum = 2
        sbrIns = 3
        sbrScrl = 4
        sbrTime = 5
        sbrDate = 6
        sbrKana = 7
    End Enum

    <VB6Object("MSComctlLib.PlacementConstants")>
    Public Enum PlacementConstants
        tabPlacementTop = 0
        tabPlacementBottom = 1
        tabPlacementLeft = 2
        tabPlacementRight = 3
    End Enum

    <VB6Object("MSComctlLib.SbarStyleConstants")>
    Public Enum SbarStyleConstants
        sbrNormal = 0
        sbrSimple = 1
    End Enum

    <VB6Object("MSComctlLib.ScrollingConstants")>
    Public Enum ScrollingConstants
        ccScrollingStandard = 0
        ccScrollingSmooth = 1
    End Enum

    <VB6Object("MSComctlLib.TabSelStyleConstants")>
    Public Enum TabSelStyleConstants
        tabTabStandard = 0
        tabTabOpposite = 1
    End Enum

    <VB6Object("MSComctlLib.TabStyleConstants")>
    Public Enum TabStyleConstants
        tabTabs = 0
        tabButtons = 1
        tabFlatButtons = 2
    End Enum

    <VB6Object("MSComctlLib.TabWidthStyleConstants")>
    Public Enum TabWidthStyleConstants
        tabJustified = 0
        tabNonJustified = 1
        tabFixed = 2
    End Enum

    <VB6Object("MSComctlLib.TextPositionConstants")>
    Public Enum TextPositionConstants
        sldAboveLeft = 0
        sldBelowRight = 1
    End Enum

    <VB6Object("MSComctlLib.TickStyleConstants")>
    Public Enum TickStyleConstants
        sldBottomRight = 0
        sldTopLeft = 1
        sldBoth = 2
        sldNoTicks = 3
    End Enum

    <VB6Object("MSComctlLib.ToolbarStyleConstants")>
    Public Enum ToolbarStyleConstants
        tbrStandard = 0
        tbrFlat = 1
    End Enum

    <VB6Object("MSComctlLib.ToolbarTextAlignConstants")>
    Public Enum ToolbarTextAlignConstants
        tbrTextAlignBottom = 0
        tbrTextAlignRight = 1
    End Enum

    <VB6Object("MSComctlLib.TreeLineStyleConstants")>
    Public Enum TreeLineStyleConstants
        tvwTreeLines = 0
        tvwRootLines = 1
    End Enum

    <VB6Object("MSComctlLib.TreeRelationshipConstants")>
    Public Enum TreeRelationshipConstants
        tvwFirst = 0
        tvwLast = 1
        tvwNext = 2
        tvwPrevious = 3
        tvwChild = 4
    End Enum

    <VB6Object("MSComctlLib.TreeStyleConstants")>
    Public Enum TreeStyleConstants
        ''' <summary>
        ''' The values follow a three-bit pattern that matches the names: 1 adds the picture, 2 adds
        ''' plus/minus and 4 adds tree lines. So tvwTreelinesPlusMinusPictureText is 4 + 2 + 1 = 7
        ''' and tvwPlusPictureText is 2 + 1 = 3.
        ''' </summary>
        tvwTextOnly = 0
        tvwPictureText = 1
        tvwPlusMinusText = 2
        tvwPlusPictureText = 3
        tvwTreelinesText = 4
        tvwTreelinesPictureText = 5
        tvwTreelinesPlusMinusText = 6
        tvwTreelinesPlusMinusPictureText = 7
    End Enum

    <VB6Object("MSComctlLib.VB4AppearanceConstants")>
    Public Enum VB4AppearanceConstants
        ''' <summary>
        ''' vbFlat and vb3D have the same values, 0 and 1, as ccFlat and cc3D in
        ''' AppearanceConstants, but they form a separate type that needs conversion under Option
        ''' Strict On.
        ''' </summary>
        vbFlat = 0
        vb3D = 1
    End Enum

    <VB6Object("MSComctlLib.ValueConstants")>
    Public Enum ValueConstants
        ''' <summary>
        ''' tbrUnpressed is 0, so a variable of this type that was never assigned reads as
        ''' unpressed.
        ''' </summary>
        tbrUnpressed = 0
        tbrPressed = 1
    End Enum

End Class
