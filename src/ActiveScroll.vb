' Declares sets of named integer constants nested in ActiveScroll, covering sizing, borders, drag
' states, mouse pointers, drop effects, scrolling, clipboard formats, picture layout and sound
' flags. The class has no fields or methods of its own. Each enumeration carries a VB6Object
' attribute whose string joins the class name and the enumeration name. Every member has an
' explicit value, so the order in the source sets no number.
Imports System
Imports System.Threading.Thread
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Security.Permissions

Public Class ActiveScroll
    ''' <summary>
    ''' Zero means no automatic sizing and 1 fills the container. The same numbers mean other things
    ''' in ActiveSplash's AutoSize enumeration, so values should not be copied across by number.
    ''' </summary>
    <VB6Object("ActiveScroll.Constants_AutoSize")> Public Enum Constants_AutoSize
        ssAutoSizeFillContainer = 1
        ssAutoSizeNone = 0
    End Enum

    <VB6Object("ActiveScroll.Constants_BorderStyle")> Public Enum Constants_BorderStyle
        ssBorderStyleFixedSingle = 1
        ssBorderStyleInset = 2
        ssBorderStyleNone = 0
        ssBorderStyleRaised = 3
    End Enum

    <VB6Object("ActiveScroll.Constants_DragOver")> Public Enum Constants_DragOver
        ssEnter = 0
        ssLeave = 1
        ssOver = 2
    End Enum

    ''' <summary>
    ''' Values run without gaps from 0 to 16, with ssCustom set apart at 99, so a range check of 0
    ''' to 16 would miss the custom pointer.
    ''' </summary>
    <VB6Object("ActiveScroll.Constants_MousePointer")> Public Enum Constants_MousePointer
        ssArrow = 1
        ssArrowHourglass = 13
        ssArrowQuestion = 14
        ssCross = 2
        ssCustom = 99
        ssDefault = 0
        ssHand = 16
        ssHourglass = 11
        ssIBeam = 3
        ssIcon = 4
        ssNoDrop = 12
        ssSize = 5
        ssSizeAll = 15
        ssSizeNESW = 6
        ssSizeNS = 7
        ssSizeNWSE = 8
        ssSizeEW = 9
        ssUpArrow = 10
    End Enum

    <VB6Object("ActiveScroll.Constants_OLEDrop")> Public Enum Constants_OLEDrop
        ssOLEDropManual = 1
        ssOLEDropNone = 0
    End Enum

    <VB6Object("ActiveScroll.Constants_OLEDropEffect")> Public Enum Constants_OLEDropEffect
        ssOLEDropEffectCopy = 1
        ssOLEDropEffectMove = 2
        ssOLEDropEffectNone = 0
        ''' <summary>
        ''' &amp;H80000000 is the Integer with only the sign bit set, -2147483648. It therefore
        ''' stays clear of the copy and move bits 1 and 2 and can be joined with either by Or.
        ''' </summary>
        ssOLEDropEffectScroll = &H80000000
    End Enum

    <VB6Object("ActiveScroll.Constants_ScrollStyle")> Public Enum Constants_ScrollStyle
        ssScrollDeferred = 1
        ssScrollImmediate = 0
    End Enum

    <VB6Object("ActiveScroll.Constants_ScrollType")> Public Enum Constants_ScrollType
        ssScrollTypeAlwaysVisible = 1
        ssScrollTypeNone = 0
        ssScrollTypeWhenNeeded = 2
    End Enum

    <VB6Object("ActiveScroll.Constants_ClipBoard")> Public Enum Constants_ClipBoard
        ssCFBitmap = 2
        ssCFDIB = 8
        ssCFEMetafile = 14
        ssCFFiles = 15
        ssCFMetafile = 3
        ssCFPalette = 9
        ssCFRTF = -16639
        ssCFText = 1
    End Enum

   <VB6Object("ActiveScroll.Constants_PictureBackgroundStyle")> Public Enum Constants_PictureBackgroundStyle
        ssCentered = 0
        ssStretched = 1
        ssTiled = 2
    End Enum

    <VB6Object("ActiveScroll.Constants_SoundFlags")> Public Enum Constants_SoundFlags
        ssPlaySoundFile = 0
        ssPlaySystemSound = &H20
    End Enum

End Class
