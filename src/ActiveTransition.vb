' Declares constants nested in ActiveTransition for sizing, borders, clipboard formats, drag
' states, mouse pointers, drop effects, transition lengths, transition styles and sound flags,
' each with explicit values. Several enumerations repeat ActiveScroll's numbers exactly. As
' separate nested types, they still need a conversion such as CType to move a value from one
' class's enumeration to the other's.
Imports System
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32


Public Class ActiveTransition

    ''' <summary>
    ''' Value 1 here names sizing the child to the transition control, which is not the meaning of 1
    ''' in ActiveScroll's AutoSize.
    ''' </summary>
    <VB6Object("ActiveTransition.Constants_AutoSize")> Public Enum Constants_AutoSize
        ssAutoSizeNone = 0
        ssChildToTransitionCtl = 1
    End Enum

    <VB6Object("ActiveTransition.Constants_BorderStyle")> Public Enum Constants_BorderStyle
        ssBorderStyleFixedSingle = 1
        ssBorderStyleInset = 2
        ssBorderStyleNone = 0
        ssBorderStyleRaised = 3
    End Enum

    <VB6Object("ActiveTransition.Constants_ClipBoard")> Public Enum Constants_ClipBoard
        ssCFBitmap = 2
        ssCFDIB = 8
        ssCFEMetafile = 14
        ssCFFiles = 15
        ssCFMetafile = 3
        ssCFPalette = 9
        ssCFRTF = -16639
        ssCFText = 1
    End Enum

    <VB6Object("ActiveTransition.Constants_DragOver")> Public Enum Constants_DragOver
        ssEnter = 0
        ssLeave = 1
        ssOver = 2
    End Enum

    <VB6Object("ActiveTransition.Constants_MousePointer")> Public Enum Constants_MousePointer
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
        ssSizeEW = 9
        ssSizeNESW = 6
        ssSizeNS = 7
        ssSizeNWSE = 8
        ssUpArrow = 10
    End Enum

    <VB6Object("ActiveTransition.Constants_OLEDrop")> Public Enum Constants_OLEDrop
        ssOLEDropManual = 1
        ssOLEDropNone = 0
    End Enum

    <VB6Object("ActiveTransition.Constants_OLEDropEffect")> Public Enum Constants_OLEDropEffect
        ssOLEDropEffectCopy = 1
        ssOLEDropEffectMove = 2
        ssOLEDropEffectNone = 0
        ssOLEDropEffectScroll = &H80000000
    End Enum

    ''' <summary>
    ''' Immediate is 0 and the other lengths rise in steps of 400: Fast 800, Medium 1200, Slow 1600.
    ''' A numeric comparison therefore orders them from fastest to slowest.
    ''' </summary>
    <VB6Object("ActiveTransition.Constants_TransitionDuration")> Public Enum Constants_TransitionDuration
        ssTransitionFast = 800
        ssTransitionImmediate = 0
        ssTransitionMedium = 1200
        ssTransitionSlow = 1600
    End Enum

    ''' <summary>
    ''' The members cover every value from 0 to 37, with ssRandom at 0. Each Uncover direction is
    ''' its Cover direction plus 17, for example ssCoverLeftUp 12 and ssUncoverLeftUp 29. The four
    ''' Wipe values 20 to 23 keep the Down, Up, Left, Right order of Cover's first four.
    ''' </summary>
    <VB6Object("ActiveTransition.Constants_TransitionType")> Public Enum Constants_TransitionType
        ssBlindsHorizontal = 1
        ssBlindsVertical = 2
        ssBoxIn = 3
        ssBoxOut = 4
        ssCheckerBoardAcross = 5
        ssCheckerBoardDown = 6
        ssCoverDown = 7
        ssCoverLeft = 9
        ssCoverLeftDown = 11
        ssCoverLeftUp = 12
        ssCoverRight = 10
        ssCoverRightDown = 13
        ssCoverRightUp = 14
        ssCoverUp = 8
        ssDissolve = 15
        ssRandom = 0
        ssRandomBarsHorizontal = 36
        ssRandomBarsVertical = 37
        ssSplitHorizontalIn = 16
        ssSplitHorizontalOut = 17
        ssSplitVerticalIn = 18
        ssSplitVerticalOut = 19
        ssStripsLeftDown = 32
        ssStripsLeftUp = 33
        ssStripsRightDown = 34
        ssStripsRightUp = 35
        ssUncoverDown = 24
        ssUncoverLeft = 26
        ssUncoverLeftDown = 28
        ssUncoverLeftUp = 29
        ssUncoverRight = 27
        ssUncoverRightDown = 30
        ssUncoverRightUp = 31
        ssUncoverUp = 25
        ssWipeDown = 20
        ssWipeLeft = 22
        ssWipeRight = 23
        ssWipeUp = 21
    End Enum

    ''' <summary>
    ''' ssPlaySoundFile is 0, so it sets no bit and cannot be detected with And. Only
    ''' ssPlaySystemSound, &amp;H20, can be tested that way.
    ''' </summary>
    <VB6Object("ActiveTransition.Constants_SoundFlags")> Public Enum Constants_SoundFlags
        ssPlaySoundFile = 0
        ssPlaySystemSound = &H20
    End Enum

End Class
