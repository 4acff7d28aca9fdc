' Defines compile-time constant tables and nothing else. The VBRUN class only nests enums whose
' member names and values follow the classic Visual Basic runtime constants, and the Friend class
' Win32 holds Windows message and notification codes as Integer constants. There are no methods or
' shared state, so there is no call order to keep; the values themselves are the contract. A
' member without an initializer takes the previous member's value plus one, starting at zero, so
' reordering or inserting members silently renumbers everything below. Several enums give one
' value to many names, so a stored number cannot be turned back into a single name.
Option Strict On
Option Explicit On

Imports System.Diagnostics.CodeAnalysis

''' <summary>
''' VBRUN acts only as a container, so its enums are reached as VBRUN.ColorConstants and so on. Each
''' enum carries a VB6Object attribute whose string is "VBRUN." followed by the enum's own name, and
''' every enum here keeps that pattern.
''' </summary>
<Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue")>
<Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1714:FlagsEnumsShouldHavePluralNames")>
Public Class [VBRUN]
    ''' <summary>
    ''' Colors are packed as &amp;H00BBGGRR: vbRed sets the low byte, vbGreen the middle byte and
    ''' vbBlue the third. Mixtures are therefore sums, e.g. vbYellow = &amp;HFF + &amp;HFF00 =
    ''' &amp;HFFFF, and vbWhite sets all three bytes. The top byte is zero for every member, which
    ''' keeps these apart from SystemColorConstants.
    ''' </summary>
    <VB6Object("VBRUN.ColorConstants")>
    Public Enum ColorConstants
        vbBlack = &H0
        vbRed = &HFF
        vbGreen = &HFF00
        vbYellow = &HFFFF
        vbBlue = &HFF0000
        vbMagenta = &HFF00FF
        vbCyan = &HFFFF00
        vbWhite = &HFFFFFF
    End Enum ' ColorConstants

    ''' <summary>
    ''' Every member has the high bit &amp;H80000000 set, with a small index in the low bits. As
    ''' Visual Basic Integer hex literals these are all negative (vbScrollBars is -2147483648), so a
    ''' negative value tells them apart from the RGB values in ColorConstants.
    ''' </summary>
    <VB6Object("VBRUN.SystemColorConstants")>
    Public Enum SystemColorConstants
        vbScrollBars = &H80000000
        vbDesktop = &H80000001
        vbActiveTitleBar = &H80000002
        vbInactiveTitleBar = &H80000003
        vbMenuBar = &H80000004
        vbWindowBackground = &H80000005
        vbWindowFrame = &H80000006
        vbMenuText = &H80000007
        vbWindowText = &H80000008
        vbTitleBarText = &H80000009
        ''' <summary>
        ''' Same value as vbTitleBarText (&amp;H80000009). Enum.ToString and Enum.GetName may return
        ''' either name for it, so code must compare values, not names.
        ''' </summary>
        vbActiveTitleBarText = &H80000009
        vbActiveBorder = &H8000000A
        vbInactiveBorder = &H8000000B
        vbApplicationWorkspace = &H8000000C
        vbHighlight = &H8000000D
        vbHighlightText = &H8000000E
        vbButtonFace = &H8000000F
        vbButtonShadow = &H80000010
        vbGrayText = &H80000011
        vbButtonText = &H80000012
        vbInactiveCaptionText = &H80000013
        ''' <summary>
        ''' Alias of vbInactiveCaptionText (&amp;H80000013), with the same name-lookup ambiguity.
        ''' </summary>
        vbInactiveTitleBarText = &H80000013
        vb3DHighlight = &H80000014
        vb3DDKShadow = &H80000015
        vb3DLight = &H80000016
        ''' <summary>
        ''' vb3DFace and vb3DShadow repeat vbButtonFace (&amp;H8000000F) and vbButtonShadow
        ''' (&amp;H80000010) rather than taking new indices. A Select Case that lists both names of
        ''' such a pair as separate cases only ever reaches the first of them.
        ''' </summary>
        vb3DFace = &H8000000F
        vb3DShadow = &H80000010
        vbInfoText = &H80000017
        vbInfoBackground = &H80000018
    End Enum ' SystemColorConstants

    ''' <summary>
    ''' No initializers, so values run from 0 (vbAlignNone) to 4 (vbAlignRight) in declaration
    ''' order. Most enums below use the same implicit numbering.
    ''' </summary>
    <VB6Object("VBRUN.AlignConstants")>
    Public Enum AlignConstants
        vbAlignNone
        vbAlignTop
        vbAlignBottom
        vbAlignLeft
        vbAlignRight
    End Enum ' AlignConstants

    <VB6Object("VBRUN.BorderStyleConstants")>
    Public Enum BorderStyleConstants
        vbTransparent
        vbBSSolid
        vbBSDash
        vbBSDot
        vbBSDashDot
        vbBSDashDotDot
        vbBSInsideSolid
    End Enum ' BorderStyleConstants

    ''' <summary>
    ''' Implicit numbering gives vbUser = 0 and vbTwips = 1, up to vbContainerSize = 10. Inserting a
    ''' member would shift every later value.
    ''' </summary>
    <VB6Object("VBRUN.ScaleModeConstants")>
    Public Enum ScaleModeConstants
        vbUser
        vbTwips
        vbPoints
        vbPixels
        vbCharacters
        vbInches
        vbMillimeters
        vbCentimeters
        vbHimetric
        vbContainerPosition
        vbContainerSize
    End Enum ' ScaleModeConstants

    ''' <summary>
    ''' vbLeftJustify = 0, vbRightJustify = 1, vbCenter = 2; centering is the last value, not the
    ''' middle one.
    ''' </summary>
    <VB6Object("VBRUN.AlignmentConstants")>
    Public Enum AlignmentConstants
        vbLeftJustify
        vbRightJustify
        vbCenter
    End Enum ' AlignmentConstants

    <VB6Object("VBRUN.ApplicationStartConstants")>
    Public Enum ApplicationStartConstants
        vbSModeStandalone
        vbSModeAutomation
    End Enum ' ApplicationStartConstants

    <VB6Object("VBRUN.AsyncTypeConstants")>
    Public Enum AsyncTypeConstants
        vbAsyncTypePicture
        vbAsyncTypeFile
        vbAsyncTypeByteArray
    End Enum ' AsyncTypeConstants

    ''' <summary>
    ''' Each member is a distinct single bit, so options combine with Or and are tested with And,
    ''' e.g. vbAsyncReadSynchronousDownload Or vbAsyncReadForceUpdate = &amp;H11. The enum lacks the
    ''' Flags attribute, so ToString on such a combination prints the number.
    ''' </summary>
    <VB6Object("VBRUN.AsyncReadConstants")>
    Public Enum AsyncReadConstants
        vbAsyncReadForceUpdate = &H10
        vbAsyncReadGetFromCacheIfNetFail = &H80000
        vbAsyncReadOfflineOperation = &H8
        vbAsyncReadResynchronize = &H200
        vbAsyncReadSynchronousDownload = &H1
    End Enum ' AsyncReadConstants

    <VB6Object("VBRUN.AsyncStatusCodeConstants")>
    Public Enum AsyncStatusCodeConstants
        ''' <summary>
        ''' Values run 0 through 6 implicitly, then jump to the explicit 10 and 11 and then 13 to
        ''' 16. The values 7 to 9 and 12 have no member.
        ''' </summary>
        vbAsyncStatusCodeError
        vbAsyncStatusCodeFindingResource
        vbAsyncStatusCodeConnecting
        vbAsyncStatusCodeRedirecting
        vbAsyncStatusCodeBeginDownloadData
        vbAsyncStatusCodeDownloadingData
        vbAsyncStatusCodeEndDownloadData
        vbAsyncStatusCodeUsingCachedCopy = 10
        vbAsyncStatusCodeSendingRequest = 11
        vbAsyncStatusCodeMIMETypeAvailable = 13
        vbAsyncStatusCodeCacheFileNameAvailable = 14
        vbAsyncStatusCodeBeginSyncOperation = 15
        vbAsyncStatusCodeEndSyncOperation = 16
    End Enum ' AsyncStatusCodeConstants

    <VB6Object("VBRUN.ButtonConstants")>
    Public Enum ButtonConstants
        vbButtonStandard
        vbButtonGraphical
    End Enum ' ButtonConstants

    ''' <summary>
    ''' vbUnchecked = 0, vbChecked = 1, vbGrayed = 2. A conversion to Boolean treats vbGrayed as
    ''' True as well, so a checked test should compare with vbChecked.
    ''' </summary>
    <VB6Object("VBRUN.CheckBoxConstants")>
    Public Enum CheckBoxConstants
        vbUnchecked
        vbChecked
        vbGrayed
    End Enum ' CheckBoxConstants

    ''' <summary>
    ''' Backed by Short rather than Integer, which keeps vbCFLink (-16640) and vbCFRTF (-16639)
    ''' inside the 16-bit range. Widening them to Integer keeps them negative.
    ''' </summary>
    <VB6Object("VBRUN.ClipBoardConstants")>
    Public Enum ClipBoardConstants As Short
        vbCFText = 1
        vbCFBitmap = 2
        vbCFMetafile = 3
        vbCFDIB = 8
        vbCFPalette = 9
        vbCFEMetafile = 14
        vbCFFiles = 15
        vbCFLink = -16640
        vbCFRTF = -16639
    End Enum ' ClipBoardConstants

    <VB6Object("VBRUN.ComboBoxConstants")>
    Public Enum ComboBoxConstants
        vbComboDropdown
        vbComboSimple
        vbComboDropdownList
    End Enum ' ComboBoxConstants

    <VB6Object("VBRUN.DataBOFconstants")>
    Public Enum DataBOFconstants
        vbMoveFirst
        vbBOF
    End Enum ' DataBOFconstants

    <VB6Object("VBRUN.DataEOFConstants")>
    Public Enum DataEOFConstants
        vbMoveLast
        vbEOF
        vbAddNew
    End Enum ' DataEOFConstants

    <VB6Object("VBRUN.DataErrorConstants")>
    Public Enum DataErrorConstants
        vbDataErrContinue
        vbDataErrDisplay
    End Enum ' DataErrorConstants

    <VB6Object("VBRUN.DataValidateConstants")>
    Public Enum DataValidateConstants
        vbDataActionCancel
        vbDataActionMoveFirst
        vbDataActionMovePrevious
        vbDataActionMoveNext
        vbDataActionMoveLast
        vbDataActionAddNew
        vbDataActionUpdate
        vbDataActionDelete
        vbDataActionFind
        vbDataActionBookmark
        vbDataActionClose
        vbDataActionUnload
    End Enum ' DataValidateConstants

    <VB6Object("VBRUN.DefaultCursorTypeConstants")>
    Public Enum DefaultCursorTypeConstants
        vbUseDefaultCursor
        vbUseODBCCursor
        vbUseServersideCursor
    End Enum ' DefaultCursorTypeConstants

    <VB6Object("VBRUN.DragConstants")>
    Public Enum DragConstants
        vbCancel
        vbBeginDrag
        vbEndDrag
    End Enum ' DragConstants

    <VB6Object("VBRUN.DragModeConstants")>
    Public Enum DragModeConstants
        vbManual
        vbAutomatic
    End Enum ' DragModeConstants

    <VB6Object("VBRUN.DragOverConstants")>
    Public Enum DragOverConstants
        vbEnter
        vbLeave
        vbOver
    End Enum ' DragOverConstants

    <VB6Object("VBRUN.DrawModeConstants")>
    Public Enum DrawModeConstants
        ''' <summary>
        ''' Starting at 1 makes the implicit members count up from there, so vbNotMergePen = 2,
        ''' vbCopyPen = 13 and vbWhiteness = 16. No member is 0.
        ''' </summary>
        vbBlackness = 1
        vbNotMergePen
        vbMaskNotPen
        vbNotCopyPen
        vbMaskPenNot
        vbInvert
        vbXorPen
        vbNotMaskPen
        vbMaskPen
        vbNotXorPen
        vbNop
        vbMergeNotPen
        vbCopyPen
        vbMergePenNot
        vbMergePen
        vbWhiteness
    End Enum ' DrawModeConstants

    <VB6Object("VBRUN.DrawStyleConstants")>
    Public Enum DrawStyleConstants
        ''' <summary>
        ''' Implicit values run vbSolid = 0 through vbInvisible = 5 and vbInsideSolid = 6.
        ''' </summary>
        vbSolid
        vbDash
        vbDot
        vbDashDot
        vbDashDotDot
        vbInvisible
        vbInsideSolid
    End Enum ' DrawStyleConstants

    <VB6Object("VBRUN.FillStyleConstants")>
    Public Enum FillStyleConstants
        ''' <summary>
        ''' vbFSSolid = 0 and vbFSTransparent = 1, so a zero fill style means solid. The hatch
        ''' patterns follow, up to vbDiagonalCross = 7.
        ''' </summary>
        vbFSSolid
        vbFSTransparent
        vbHorizontalLine
        vbVerticalLine
        vbUpwardDiagonal
        vbDownwardDiagonal
        vbCross
        vbDiagonalCross
    End Enum ' FillStyleConstants

    <VB6Object("VBRUN.FormArrangeConstants")>
    Public Enum FormArrangeConstants
        vbCascade
        vbTileHorizontal
        vbTileVertical
        vbArrangeIcons
    End Enum ' FormArrangeConstants

    <VB6Object("VBRUN.FormBorderStyleConstants")>
    Public Enum FormBorderStyleConstants
        vbBSNone
        vbFixedSingle
        vbSizable
        vbFixedDialog
''' <summary>
''' vbFixedDouble is pinned to 3, the same value as vbFixedDialog, and implicit numbering resumes
''' from it, so vbFixedToolWindow = 4 and vbSizableToolWindow = 5. Giving vbFixedDouble another
''' value would move both of those members. Obsolete makes the compiler warn on any use of it.
''' </summary>
<Obsolete()> vbFixedDouble = 3
        vbFixedToolWindow
        vbSizableToolWindow
    End Enum ' FormBorderStyleConstants

    <VB6Object("VBRUN.FormShowConstants")>
    Public Enum FormShowConstants
        vbModeless
        vbModal
    End Enum ' FormShowConstants

    <VB6Object("VBRUN.FormWindowStateConstants")>
    Public Enum FormWindowStateConstants
        vbNormal
        vbMinimized
        vbMaximized
    End Enum ' FormWindowStateConstants

    ''' <summary>
    ''' Flags marks these as combinable bits, e.g. Box Or BoxFilled = &amp;HC, while None (0) means
    ''' no option is set. [Step] is bracketed because Step is a Visual Basic keyword; it is still
    ''' referred to as GraphicsOptions.Step.
    ''' </summary>
    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue")>
    <Flags()>
    <VB6Object("VBRUN.GraphicsOptions")>
    Public Enum GraphicsOptions
        None = &H0
        [Step] = &H1
        Step2 = &H2
        Box = &H4
        BoxFilled = &H8
    End Enum

    <VB6Object("VBRUN.HitResultConstants")>
    Public Enum HitResultConstants
        vbHitResultOutside
        vbHitResultTransparent
        vbHitResultClose
        vbHitResultHit
    End Enum ' HitResultConstants

    ''' <summary>
    ''' Letter and digit members equal the ASCII codes of the uppercase letters and digits, so
    ''' vbKeyA = &amp;H41 = AscW("A") and vbKey0 = &amp;H30 = AscW("0"). A letter's code is vbKeyA
    ''' plus its offset, e.g. vbKeyA + 2 = vbKeyC.
    ''' </summary>
    <VB6Object("VBRUN.KeyCodeConstants")>
    Public Enum KeyCodeConstants
        vbKeyLButton = &H1
        vbKeyRButton = &H2
        vbKeyCancel = &H3
        vbKeyMButton = &H4
        vbKeyBack = &H8
        vbKeyTab = &H9
        vbKeyClear = &HC
        vbKeyReturn = &HD
        vbKeyShift = &H10
        vbKeyControl = &H11
        vbKeyMenu = &H12
        vbKeyPause = &H13
        vbKeyCapital = &H14
        vbKeyEscape = &H1B
        vbKeySpace = &H20
        vbKeyPageUp = &H21
        vbKeyPageDown = &H22
        vbKeyEnd = &H23
        vbKeyHome = &H24
        vbKeyLeft = &H25
        vbKeyUp = &H26
        vbKeyRight = &H27
        vbKeyDown = &H28
        vbKeySelect = &H29
        vbKeyPrint = &H2A
        vbKeyExecute = &H2B
        vbKeySnapshot = &H2C
        vbKeyInsert = &H2D
        vbKeyDelete = &H2E
        vbKeyHelp = &H2F
        ''' <summary>
        ''' Keypad digits are consecutive from &amp;H60, so digit n is vbKeyNumpad0 + n; for
        ''' example, 7 gives &amp;H67.
        ''' </summary>
        vbKeyNumpad0 = &H60
        vbKeyNumpad1 = &H61
        vbKeyNumpad2 = &H62
        vbKeyNumpad3 = &H63
        vbKeyNumpad4 = &H64
        vbKeyNumpad5 = &H65
        vbKeyNumpad6 = &H66
        vbKeyNumpad7 = &H67
        vbKeyNumpad8 = &H68
        vbKeyNumpad9 = &H69
        vbKeyMultiply = &H6A
        vbKeyAdd = &H6B
        vbKeySeparator = &H6C
        vbKeySubtract = &H6D
        vbKeyDecimal = &H6E
        vbKeyDivide = &H6F
        ''' <summary>
        ''' F1 through F16 are consecutive from &amp;H70, so Fn is vbKeyF1 + n - 1; for example, F12
        ''' = &amp;H70 + 11 = &amp;H7B.
        ''' </summary>
        vbKeyF1 = &H70
        vbKeyF2 = &H71
        vbKeyF3 = &H72
        vbKeyF4 = &H73
        vbKeyF5 = &H74
        vbKeyF6 = &H75
        vbKeyF7 = &H76
        vbKeyF8 = &H77
        vbKeyF9 = &H78
        vbKeyF10 = &H79
        vbKeyF11 = &H7A
        vbKeyF12 = &H7B
        vbKeyF13 = &H7C
        vbKeyF14 = &H7D
        vbKeyF15 = &H7E
        vbKeyF16 = &H7F
        vbKeyNumlock = &H90
        vbKeyScrollLock = &H91
        ''' <summary>
        ''' Declared after the function keys but with explicit values, so their place in the source
        ''' has no effect on them.
        ''' </summary>
        vbKeyA = &H41
        vbKeyB = &H42
        vbKeyC = &H43
        vbKeyD = &H44
        vbKeyE = &H45
        vbKeyF = &H46
        vbKeyG = &H47
        vbKeyH = &H48
        vbKeyI = &H49
        vbKeyJ = &H4A
        vbKeyK = &H4B
        vbKeyL = &H4C
        vbKeyM = &H4D
        vbKeyN = &H4E
        vbKeyO = &H4F
        vbKeyP = &H50
        vbKeyQ = &H51
        vbKeyR = &H52
        vbKeyS = &H53
        vbKeyT = &H54
        vbKeyU = &H55
        vbKeyV = &H56
        vbKeyW = &H57
        vbKeyX = &H58
        vbKeyY = &H59
        vbKeyZ = &H5A
        vbKey0 = &H30
        vbKey1 = &H31
        vbKey2 = &H32
        vbKey3 = &H33
        vbKey4 = &H34
        vbKey5 = &H35
        vbKey6 = &H36
        vbKey7 = &H37
        vbKey8 = &H38
        vbKey9 = &H39
    End Enum ' KeyCodeConstants

    <VB6Object("VBRUN.LinkErrorConstants")>
    Public Enum LinkErrorConstants
        vbWrongFormat = 1
        vbDDESourceClosed = 6
        vbTooManyLinks = 7
        vbDataTransferFailed = 8
    End Enum ' LinkErrorConstants

    ''' <summary>
    ''' Two numbering runs share one enum: vbLinkNone = 0 and vbLinkSource = 1, then vbLinkAutomatic
    ''' is reset to 1, so vbLinkManual = 2 and vbLinkNotify = 3. vbLinkSource and vbLinkAutomatic
    ''' are therefore equal.
    ''' </summary>
    <VB6Object("VBRUN.LinkModeConstants")>
    Public Enum LinkModeConstants As Short
        vbLinkNone
        vbLinkSource
        vbLinkAutomatic = 1
        vbLinkManual
        vbLinkNotify
    End Enum ' LinkModeConstants

    <VB6Object("VBRUN.ListBoxConstants")>
    Public Enum ListBoxConstants
        vbListBoxStandard
        vbListBoxCheckbox
    End Enum ' ListBoxConstants

    <VB6Object("VBRUN.LoadPictureColorConstants")>
    Public Enum LoadPictureColorConstants
        vbLPDefault
        vbLPMonochrome
        vbLPVGAColor
        vbLPColor
    End Enum ' LoadPictureColorConstants

    ''' <summary>
    ''' Values are explicit and not in declaration order (vbLPSmall = 0 follows vbLPLarge = 1), so
    ''' moving these lines changes nothing.
    ''' </summary>
    <VB6Object("VBRUN.LoadPictureSizeConstants")>
    Public Enum LoadPictureSizeConstants
        vbLPLarge = 1
        vbLPSmall = 0
        vbLPLargeShell = 3
        vbLPSmallShell = 2
        vbLPCustom = 4
    End Enum ' LoadPictureSizeConstants

    <VB6Object("VBRUN.LoadResConstants")>
    Public Enum LoadResConstants
        vbResBitmap
        vbResIcon
        vbResCursor
    End Enum ' LoadResConstants

    <VB6Object("VBRUN.LogEventTypeConstants")>
    Public Enum LogEventTypeConstants
        ''' <summary>
        ''' The values 1, 2 and 4 are powers of two, so each event type occupies its own bit.
        ''' </summary>
        vbLogEventTypeError = 1
        vbLogEventTypeWarning = 2
        vbLogEventTypeInformation = 4
    End Enum ' LogEventTypeConstants

    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue")>
    <VB6Object("VBRUN.LogModeConstants")>
    Public Enum LogModeConstants
        ''' <summary>
        ''' The low values 0 to 3 pick one logging mode, while &amp;H10 and &amp;H20 sit in higher
        ''' bits and can be added, e.g. vbLogToFile Or vbLogOverwrite = &amp;H12. Masking with 3
        ''' recovers the mode: &amp;H12 And 3 = 2.
        ''' </summary>
        vbLogAuto = 0
        vbLogOff = 1
        vbLogToFile = 2
        vbLogToNT = 3
        vbLogOverwrite = &H10
        vbLogThreadID = &H20
    End Enum ' LogModeConstants

    ''' <summary>
    ''' Numbered from 1 upward in declaration order, with no F10 members, so F11 directly follows
    ''' F9. For example, vbMenuAccelCtrlZ = 26, vbMenuAccelF1 = 27, vbMenuAccelF9 = 35,
    ''' vbMenuAccelF11 = 36, vbMenuAccelShiftCtrlF12 = 70 and vbMenuAccelAltBksp = 75. A member
    ''' added anywhere but the end renumbers everything after it.
    ''' </summary>
    <VB6Object("VBRUN.MenuAccelConstants")>
    Public Enum MenuAccelConstants
        vbMenuAccelCtrlA = 1
        vbMenuAccelCtrlB
        vbMenuAccelCtrlC
        vbMenuAccelCtrlD
        vbMenuAccelCtrlE
        vbMenuAccelCtrlF
        vbMenuAccelCtrlG
        vbMenuAccelCtrlH
        vbMenuAccelCtrlI
        vbMenuAccelCtrlJ
        vbMenuAccelCtrlK
        vbMenuAccelCtrlL
        vbMenuAccelCtrlM
        vbMenuAccelCtrlN
        vbMenuAccelCtrlO
        vbMenuAccelCtrlP
        vbMenuAccelCtrlQ
        vbMenuAccelCtrlR
        vbMenuAccelCtrlS
        vbMenuAccelCtrlT
        vbMenuAccelCtrlU
        vbMenuAccelCtrlV
        vbMenuAccelCtrlW
        vbMenuAccelCtrlX
        vbMenuAccelCtrlY
        vbMenuAccelCtrlZ
        vbMenuAccelF1
        vbMenuAccelF2
        vbMenuAccelF3
        vbMenuAccelF4
        vbMenuAccelF5
        vbMenuAccelF6
        vbMenuAccelF7
        vbMenuAccelF8
        vbMenuAccelF9
        vbMenuAccelF11
        vbMenuAccelF12
        vbMenuAccelCtrlF1
        vbMenuAccelCtrlF2
        vbMenuAccelCtrlF3
        vbMenuAccelCtrlF4
        vbMenuAccelCtrlF5
        vbMenuAccelCtrlF6
        vbMenuAccelCtrlF7
        vbMenuAccelCtrlF8
        vbMenuAccelCtrlF9
        vbMenuAccelCtrlF11
        vbMenuAccelCtrlF12
        vbMenuAccelShiftF1
        vbMenuAccelShfitF2
        vbMenuAccelShiftF3
        vbMenuAccelShiftF4
        vbMenuAccelShiftF5
        vbMenuAccelShiftF6
        vbMenuAccelShiftF7
        vbMenuAccelShiftF8
        vbMenuAccelShiftF9
        vbMenuAccelShiftF11
        vbMenuAccelShiftF12
        vbMenuAccelShiftCtrlF1
        vbMenuAccelShiftCtrlF2
        vbMenuAccelShiftCtrlF3
        vbMenuAccelShiftCtrlF4
        vbMenuAccelShiftCtrlF5
        vbMenuAccelShiftCtrlF6
        vbMenuAccelShiftCtrlF7
        vbMenuAccelShiftCtrlF8
        vbMenuAccelShiftCtrlF9
        vbMenuAccelShiftCtrlF11
        vbMenuAccelShiftCtrlF12
        vbMenuAccelCtrlIns
        vbMenuAccelShiftIns
        vbMenuAccelDel
        vbMenuAccelShiftDel
        vbMenuAccelAltBksp
    End Enum ' MenuAccelConstants

    ''' <summary>
    ''' Two groups share zero. The button bit (&amp;H2) and the alignment bits (&amp;H4, &amp;H8)
    ''' can be combined, e.g. vbPopupMenuRightButton Or vbPopupMenuCenterAlign = &amp;H6. A value of
    ''' 0 means the left button and left alignment at once.
    ''' </summary>
    <VB6Object("VBRUN.MenuControlConstants")>
    Public Enum MenuControlConstants
        vbPopupMenuLeftButton = &H0
        vbPopupMenuRightButton = &H2
        vbPopupMenuLeftAlign = &H0
        vbPopupMenuCenterAlign = &H4
        vbPopupMenuRightAlign = &H8
    End Enum ' MenuControlConstants

    <VB6Object("VBRUN.MouseButtonConstants")>
    Public Enum MouseButtonConstants
        ''' <summary>
        ''' Single bits, so a combined button state is tested with And. For example, 3 And
        ''' vbRightButton is nonzero when the left and right buttons are both down.
        ''' </summary>
        vbLeftButton = &H1
        vbRightButton = &H2
        vbMiddleButton = &H4
    End Enum ' MouseButtonConstants

    <VB6Object("VBRUN.MousePointerConstants")>
    Public Enum MousePointerConstants
        vbDefault
        vbArrow
        vbCrosshair
        vbIbeam
        vbIconPointer
        vbSizePointer
        vbSizeNESW
        vbSizeNS
        vbSizeNWSE
        vbSizeWE
        vbUpArrow
        vbHourglass
        vbNoDrop
        vbArrowHourglass
        vbArrowQuestion
        vbSizeAll
        ''' <summary>
        ''' vbCustom is pinned to 99 after the implicit run from 0 to 15 (vbSizeAll = 15), leaving
        ''' 16 to 98 unnamed.
        ''' </summary>
        vbCustom = 99
    End Enum ' MousePointerConstants

    <VB6Object("VBRUN.MultiSelectConstants")>
    Public Enum MultiSelectConstants
        vbMultiSelectNone
        vbMultiSelectSimple
        vbMultiSelectExtended
    End Enum ' MultiSelectConstants

    ''' <summary>
    ''' Several groups live in one enum and restart numbering with explicit zeros: display 0 to 1,
    ''' activation 0 to 3 and sizing 0 to 3. These are followed by explicit values that reuse 0 to
    ''' 3, negatives down to -6 and bit flags up to &amp;H800. Many names share a value
    ''' (vbOLESizeZoom, vbOLEActivateAuto, vbOLENone and vbOLERenamed are all 3), so a member must
    ''' be chosen by context, never looked up from a number.
    ''' </summary>
    <VB6Object("VBRUN.OLEContainerConstants")>
    Public Enum OLEContainerConstants
        vbOLEDisplayContent
        vbOLEDisplayIcon
        vbOLEActivateManual = 0
        vbOLEActivateGetFocus
        vbOLEActivateDoubleclick
        vbOLEActivateAuto
        vbOLESizeClip = 0
        vbOLESizeStretch
        vbOLESizeAutoSize
        vbOLESizeZoom
        vbOLEPrimary = 0
        vbOLELinked = 0
        vbOLEEmbedded = 1
        vbOLENone = 3
        vbOLEEither = 2
        vbOLEFrozen = 1
        vbOLEUIActivate = -4
        vbOLEInPlaceActivate = -5
        vbOLEOpen = -2
        vbOLEHide = -3
        vbOLEClosed = 2
        vbOLERenamed = 3
        vbOLESaved = 1
        vbOLEShow = -1
        vbOLEDiscardUndoState = -6
        vbOLEChanged = 0
        vbOLEFlagGrayed = &H1
        vbOLEFlagDisabled = &H2
        vbOLEFlagChecked = &H8
        vbOLEFlagSeparator = &H800
        vbOLEMiscFlagDisableInPlace = &H2
        vbOLEMiscFlagMemStorage = &H1
        vbOLEAutomatic = 0
        vbOLEManual = 2
    End Enum ' OLEContainerConstants

    <VB6Object("VBRUN.OLEDragConstants")>
    Public Enum OLEDragConstants
        vbOLEDragManual
        vbOLEDragAutomatic
    End Enum ' OLEDragConstants

    <VB6Object("VBRUN.OLEDropConstants")>
    Public Enum OLEDropConstants
        vbOLEDropNone
        vbOLEDropManual
        vbOLEDropAutomatic
    End Enum ' OLEDropConstants

    <VB6Object("VBRUN.OLEDropEffectConstants")>
    Public Enum OLEDropEffectConstants
        vbDropEffectNone
        vbDropEffectCopy
        vbDropEffectMove
        ''' <summary>
        ''' -2147483648 is Integer.MinValue, which is only the high bit. It can therefore be Or-ed
        ''' with vbDropEffectCopy (1) or vbDropEffectMove (2) without overlapping either.
        ''' </summary>
        vbDropEffectScroll = -2147483648
    End Enum ' OLEDropEffectConstants

    ''' <summary>
    ''' vbHot and vbServer are both 1, so they cannot be told apart by value.
    ''' </summary>
    <VB6Object("VBRUN.OldLinkModeConstants")>
    Public Enum OldLinkModeConstants
        vbHot = 1
        vbCold = 2
        vbServer = 1
    End Enum ' OldLinkModeConstants

    <VB6Object("VBRUN.PaletteModeConstants")>
    Public Enum PaletteModeConstants
        vbPaletteModeHalftone
        vbPaletteModeUseZOrder
        vbPaletteModeCustom
        vbPaletteModeContainer
        vbPaletteModeNone
        vbPaletteModeObject
    End Enum ' PaletteModeConstants

    <VB6Object("VBRUN.ParentControlsType")>
    Public Enum ParentControlsType
        vbNoExtender
        vbExtender
    End Enum ' ParentControlsType

    <VB6Object("VBRUN.PictureTypeConstants")>
    Public Enum PictureTypeConstants
        vbPicTypeNone
        vbPicTypeBitmap
        vbPicTypeMetafile
        vbPicTypeIcon
        vbPicTypeEMetafile
    End Enum ' PictureTypeConstants

    ''' <summary>
    ''' Unrelated printer settings share one enum: orientation 1 to 2, paper sizes 1 to 41 plus
    ''' vbPRPSUser = 256, duplex 1 to 3, color mode 1 to 2, quality -1 to -4, and bins 1 to 11 and
    ''' 14. Values collide across groups; for example, vbPRORPortrait, vbPRPSLetter, vbPRDPSimplex,
    ''' vbPRCMMonochrome and vbPRBNUpper are all 1.
    ''' </summary>
    <VB6Object("VBRUN.PrinterObjectConstants")>
    Public Enum PrinterObjectConstants
        vbPRORPortrait = 1
        vbPRORLandscape = 2
        vbPRPSLetter = 1
        vbPRPSLetterSmall = 2
        vbPRPSTabloid = 3
        vbPRPSLedger = 4
        vbPRPSLegal = 5
        vbPRPSStatement = 6
        vbPRPSExecutive = 7
        vbPRPSA3 = 8
        vbPRPSA4 = 9
        vbPRPSA4Small = 10
        vbPRPSA5 = 11
        vbPRPSB4 = 12
        vbPRPSB5 = 13
        vbPRPSFolio = 14
        vbPRPSQuarto = 15
        vbPRPS10x14 = 16
        vbPRPS11x17 = 17
        vbPRPSNote = 18
        vbPRPSEnv9 = 19
        vbPRPSEnv10 = 20
        vbPRPSEnv11 = 21
        vbPRPSEnv12 = 22
        vbPRPSEnv14 = 23
        vbPRPSCSheet = 24
        vbPRPSDSheet = 25
        vbPRPSESheet = 26
        vbPRPSEnvDL = 27
        vbPRPSEnvC5 = 28
        vbPRPSEnvC3 = 29
        vbPRPSEnvC4 = 30
        vbPRPSEnvC6 = 31
        vbPRPSEnvC65 = 32
        vbPRPSEnvB4 = 33
        vbPRPSEnvB5 = 34
        vbPRPSEnvB6 = 35
        vbPRPSEnvItaly = 36
        vbPRPSEnvMonarch = 37
        vbPRPSEnvPersonal = 38
        vbPRPSFanfoldUS = 39
        vbPRPSFanfoldStdGerman = 40
        vbPRPSFanfoldLglGerman = 41
        vbPRPSUser = 256
        vbPRDPHorizontal = 2
        vbPRDPVertical = 3
        vbPRDPSimplex = 1
        vbPRCMMonochrome = 1
        vbPRCMColor = 2
        ''' <summary>
        ''' The quality members are negative and not listed in numeric order: draft -1, low -2,
        ''' medium -3 and high -4.
        ''' </summary>
        vbPRPQDraft = -1
        vbPRPQHigh = -4
        vbPRPQLow = -2
        vbPRPQMedium = -3
        vbPRBNUpper = 1
        vbPRBNLower = 2
        vbPRBNMiddle = 3
        vbPRBNManual = 4
        vbPRBNEnvelope = 5
        vbPRBNEnvManual = 6
        vbPRBNAuto = 7
        vbPRBNTractor = 8
        vbPRBNSmallFmt = 9
        vbPRBNLargeFmt = 10
        vbPRBNLargeCapacity = 11
        vbPRBNCassette = 14
    End Enum ' PrinterObjectConstants

    <VB6Object("VBRUN.QueryUnloadConstants")>
    Public Enum QueryUnloadConstants
        vbFormControlMenu
        vbFormCode
        vbAppWindows
        vbAppTaskManager
        vbFormMDIForm
        vbFormOwner
    End Enum ' QueryUnloadConstants

    ''' <summary>
    ''' Each member has an explicit value, so reordering this list changes none of them.
    ''' </summary>
    <VB6Object("VBRUN.RasterOpConstants")>
    Public Enum RasterOpConstants
        vbDstInvert = &H550009
        vbMergeCopy = &HC000CA
        vbMergePaint = &HBB0226
        vbNotSrcCopy = &H330008
        vbNotSrcErase = &H1100A6
        vbPatCopy = &HF00021
        vbPatInvert = &H5A0049
        vbPatPaint = &HFB0A09
        vbSrcAnd = &H8800C6
        vbSrcCopy = &HCC0020
        vbSrcErase = &H440328
        vbSrcInvert = &H660046
        vbSrcPaint = &HEE0086
    End Enum ' RasterOpConstants

    <VB6Object("VBRUN.RecordsetTypeConstants")>
    Public Enum RecordsetTypeConstants
        vbRSTypeTable
        vbRSTypeDynaset
        vbRSTypeSnapShot
    End Enum ' RecordsetTypeConstants

    ''' <summary>
    ''' Implicit values make vbBoth = 3, which equals vbHorizontal Or vbVertical (1 Or 2).
    ''' </summary>
    <VB6Object("VBRUN.ScrollBarConstants")>
    Public Enum ScrollBarConstants
        vbSBNone
        vbHorizontal
        vbVertical
        vbBoth
    End Enum ' ScrollBarConstants

    <VB6Object("VBRUN.ShapeConstants")>
    Public Enum ShapeConstants
        vbShapeRectangle
        vbShapeSquare
        vbShapeOval
        vbShapeCircle
        vbShapeRoundedRectangle
        vbShapeRoundedSquare
    End Enum ' ShapeConstants

    ''' <summary>
    ''' Shift, Ctrl and Alt are separate bits. A state with Shift and Ctrl held is 3, so test with
    ''' (value And vbCtrlMask) &lt;&gt; 0 rather than with equality.
    ''' </summary>
    <VB6Object("VBRUN.ShiftConstants")>
    Public Enum ShiftConstants
        vbShiftMask = &H1
        vbCtrlMask = &H2
        vbAltMask = &H4
    End Enum ' ShiftConstants

    <VB6Object("VBRUN.StartUpPositionConstants")>
    Public Enum StartUpPositionConstants
        vbStartUpManual
        vbStartUpOwner
        vbStartUpScreen
        vbStartUpWindowsDefault
    End Enum ' StartUpPositionConstants

''' <summary>
''' Explicit, contiguous values from 0 to 8, so vbVEmpty + n steps through them in order.
''' </summary>
<Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue")>
    <VB6Object("VBRUN.VariantTypeConstants")>
    Public Enum VariantTypeConstants
        vbVEmpty = 0
        vbVNull = 1
        vbVInteger = 2
        vbVLong = 3
        vbVSingle = 4
        vbVDouble = 5
        vbVCurrency = 6
        vbVDate = 7
        vbVString = 8
    End Enum ' VariantTypeConstants

    <VB6Object("VBRUN.ZOrderConstants")>
    Public Enum ZOrderConstants
        vbBringToFront
        vbSendToBack
    End Enum ' ZOrderConstants

End Class ' Class [VBRUN]

''' <summary>
''' Friend, so only code in the same assembly can reach these constants. They are plain Integers
''' with no enum type, so the compiler does not check which group a value belongs to.
''' </summary>
<SuppressMessage("Microsoft.Naming", "CA1725")>
Friend Class Win32
    ''' <summary>
    ''' CB_GETTOPINDEX (&amp;H15B) and CB_SETTOPINDEX (&amp;H15C) are adjacent codes.
    ''' </summary>
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const CB_GETTOPINDEX As Integer = &H15B
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const CB_SETTOPINDEX As Integer = &H15C
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_ACTIVATE As Integer = &H6
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_CLOSE As Integer = &H10
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_COPYDATA As Integer = &H4A
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_DESTROY As Integer = &H2
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_DEVICECHANGE As Integer = &H219
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_DEVMODECHANGE As Integer = &H1B
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_DISPLAYCHANGE As Integer = &H7E
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_ERASEBKGND As Integer = &H14
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_MOUSEACTIVATE As Integer = &H21
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_MOUSEWHEEL As Integer = &H20A
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_NCLBUTTONDOWN As Integer = &HA1
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_POWERBROADCAST As Integer = &H218
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_SETCURSOR As Integer = &H20
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_SETREDRAW As Integer = &HB
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_SYSCOLORCHANGE As Integer = &H15
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_SYSCOMMAND As Integer = &H112
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_TIMECHANGE As Integer = &H1E
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_UPDATEUISTATE As Integer = &H128
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_VSCROLL As Integer = &H115
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_WININICHANGE As Integer = &H1A
    ''' <summary>
    ''' Defined from WM_WININICHANGE, so both are &amp;H1A. In a Select Case that lists them as
    ''' separate cases, the later of the two can never match.
    ''' </summary>
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const WM_SETTINGCHANGE As Integer = WM_WININICHANGE
    ''' <summary>
    ''' PBT_ values are the Windows event codes that accompany WM_POWERBROADCAST (&amp;H218).
    ''' PBT_APMQUERYSUSPEND is 0, while the others are 4, 6 and 7.
    ''' </summary>
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const PBT_APMQUERYSUSPEND As Integer = &H0
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const PBT_APMSUSPEND As Integer = &H4
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const PBT_APMRESUMECRITICAL As Integer = &H6
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const PBT_APMRESUMESUSPEND As Integer = &H7
    ''' <summary>
    ''' DBT_DEVTYP_ values are Windows device-type codes used with WM_DEVICECHANGE (&amp;H219)
    ''' notifications: volume is 2 and device interface is 5.
    ''' </summary>
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const DBT_DEVTYP_VOLUME As Integer = &H2
    <SuppressMessage("Microsoft.Performance", "CA1823")>
    Public Const DBT_DEVTYP_DEVICEINTERFACE As Integer = &H5
End Class ' Class Win32
