' Holds the common dialog constants as enums nested in one class, so callers write names such as
' MSComDlg.FileOpenConstants.cdlOFNExplorer. Each enum carries a VB6Object attribute whose text is
' the class name, a dot and the enum name. Some enums are bit flags, combined with Or and tested
' with And. The others are plain lists of choices. None has the Flags attribute, so ToString on a
' combined value usually prints a number rather than member names.
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Public Class MSComDlg

    <VB6Object("MSComDlg.ErrorConstants")>
    Public Enum ErrorConstants
        ''' <summary>
        ''' The codes fall in unrelated ranges, and cdlDialogFailure is negative (-32768). A range
        ''' test such as &gt; 0 would miss it, so match codes against members by equality.
        ''' </summary>
        cdlCancel = 32755
        cdlInvalidPropertyValue = 380
        cdlSetNotSupported = 383
        cdlGetNotSupported = 394
        cdlDialogFailure = -32768
        cdlInvalidSafeModeProcCall = 680
        cdlNoFonts = 24574
        cdlSubclassFailure = 20478
        cdlInvalidFileName = 20477
        cdlBufferTooSmall = 20476
        cdlNoDefaultPrn = 28663
        cdlNoDevices = 28664
        cdlPrinterNotFound = 28660
        cdlCreateICFailure = 28661
        cdlDndmMismatch = 28662
        cdlInitFailure = 28665
        cdlLoadDrvFailure = 28667
        cdlGetDevModeFail = 28666
        cdlRetDefFailure = 28668
        cdlLoadResFailure = 32760
        cdlLockResFailure = 32759
        cdlMemAllocFailure = 32758
        cdlMemLockFailure = 32757
        cdlNoInstance = 32763
        cdlFindResFailure = 32761
        cdlNoTemplate = 32764
        cdlHelp = 32751
        cdlAlloc = 32752
        cdlParseFailure = 28669
        cdlSetupFailure = 28670
        cdlPrinterCodes = 28671
        cdlInitialization = 32765
        cdlLoadStrFailure = 32762
    End Enum

    <VB6Object("MSComDlg.ColorConstants")>
    Public Enum ColorConstants
        ''' <summary>
        ''' Each member is a single bit. cdlCCRGBInit Or cdlCCFullOpen gives 3, and (3 And
        ''' cdlCCFullOpen) &lt;&gt; 0 tests for one option.
        ''' </summary>
        cdlCCRGBInit = 1
        cdlCCFullOpen = 2
        cdlCCPreventFullOpen = 4
        cdlCCHelpButton = 8
    End Enum

    <VB6Object("MSComDlg.FileOpenConstants")>
    Public Enum FileOpenConstants
        ''' <summary>
        ''' Every member is a distinct power of two, declared out of numeric order. For example,
        ''' cdlOFNHideReadOnly Or cdlOFNFileMustExist is 4 + 4096 = 4100.
        ''' </summary>
        cdlOFNReadOnly = 1
        cdlOFNOverwritePrompt = 2
        cdlOFNHideReadOnly = 4
        cdlOFNNoChangeDir = 8
        cdlOFNHelpButton = 16
        cdlOFNAllowMultiselect = 512
        cdlOFNExtensionDifferent = 1024
        cdlOFNPathMustExist = 2048
        cdlOFNFileMustExist = 4096
        cdlOFNCreatePrompt = 8192
        cdlOFNShareAware = 16384
        cdlOFNNoReadOnlyReturn = 32768
        cdlOFNNoDereferenceLinks = 1048576
        cdlOFNNoLongNames = 262144
        cdlOFNNoValidate = 256
        cdlOFNExplorer = 524288
        cdlOFNLongNames = 2097152
    End Enum

    <VB6Object("MSComDlg.FontsConstants")>
    Public Enum FontsConstants
        cdlCFScreenFonts = 1
        cdlCFPrinterFonts = 2
        ''' <summary>
        ''' cdlCFBoth is not a bit of its own but 1 Or 2. (flags And cdlCFBoth) &lt;&gt; 0 is true
        ''' when either bit is set, so compare the result with cdlCFBoth to require both.
        ''' </summary>
        cdlCFBoth = 3
        cdlCFHelpButton = 4
        cdlCFEffects = 256
        cdlCFApply = 512
        cdlCFANSIOnly = 1024
        cdlCFNoVectorFonts = 2048
        cdlCFNoSimulations = 4096
        cdlCFLimitSize = 8192
        cdlCFFixedPitchOnly = 16384
        cdlCFWYSIWYG = 32768
        cdlCFForceFontExist = 65536
        cdlCFScalableOnly = 131072
        cdlCFTTOnly = 262144
        cdlCFNoFaceSel = 524288
        cdlCFNoStyleSel = 1048576
        cdlCFNoSizeSel = 2097152
    End Enum

    <VB6Object("MSComDlg.HelpConstants")>
    Public Enum HelpConstants
        ''' <summary>
        ''' Two pairs share values: cdlHelpIndex and cdlHelpContents are both 3, and cdlHelpSetIndex
        ''' and cdlHelpSetContents are both 5. Code cannot tell each pair apart, and ToString on 3
        ''' or 5 may return either name.
        ''' </summary>
        cdlHelpContext = 1
        cdlHelpQuit = 2
        cdlHelpIndex = 3
        cdlHelpContents = 3
        cdlHelpHelpOnHelp = 4
        cdlHelpSetIndex = 5
        cdlHelpSetContents = 5
        cdlHelpContextPopup = 8
        cdlHelpForceFile = 9
        cdlHelpKey = 257
        cdlHelpCommandHelp = 258
        cdlHelpPartialKey = 261
    End Enum

    <VB6Object("MSComDlg.PrinterConstants")>
    Public Enum PrinterConstants
        ''' <summary>
        ''' cdlPDAllPages is 0, so (flags And cdlPDAllPages) is always 0 and Or-ing it into a value
        ''' changes nothing.
        ''' </summary>
        cdlPDAllPages = 0
        cdlPDCollate = 16
        cdlPDDisablePrintToFile = 524288
        cdlPDHelpButton = 2048
        cdlPDHidePrintToFile = 1048576
        cdlPDNoPageNums = 8
        cdlPDNoSelection = 4
        cdlPDNoWarning = 128
        cdlPDPageNums = 2
        cdlPDPrintSetup = 64
        cdlPDPrintToFile = 32
        cdlPDReturnDC = 256
        cdlPDReturnDefault = 1024
        cdlPDReturnIC = 512
        cdlPDSelection = 1
        cdlPDUseDevModeCopies = 262144
    End Enum

    <VB6Object("MSComDlg.PrinterOrientationConstants")>
    Public Enum PrinterOrientationConstants
        ''' <summary>
        ''' Numbering starts at 1, so a variable of this type left at its default 0 holds no named
        ''' member.
        ''' </summary>
        cdlPortrait = 1
        cdlLandscape = 2
    End Enum

End Class
