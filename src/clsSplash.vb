' Declares constants nested in ActiveSplash, with explicit values and no other members. Most of
' them repeat the ActiveScroll and ActiveTransition sets. The sound flags and sizing values
' differ.
Imports System
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports Microsoft.Win32

Public Class ActiveSplash
#Region "Enumerations"

''' <summary>
''' Each member is a distinct single bit from &amp;H1 to &amp;H20, so flags combine with Or and can
''' be tested with And. For example, ssWaitAndPlay Or ssDownload gives 3.
''' </summary>
<VB6Object("ActiveSplash.Constants_AsyncSoundFlags")> Public Enum Constants_AsyncSoundFlags
    ssDownload = &H2
    ssPlayDefault = &H4
    ssPlayIfCached = &H8
    ssPlaySystemSound = &H20
    ssPlayWhenDownloaded = &H10
    ssWaitAndPlay = &H1
End Enum

''' <summary>
''' Here 0 means sizing the picture to the control rather than no sizing, and 2 sizes the control to
''' the picture.
''' </summary>
<VB6Object("ActiveSplash.Constants_AutoSize")> Public Enum Constants_AutoSize
    ssAutoSizeControlToPicture = 2
    ssAutoSizePictureToContainer = 1
    ssAutoSizePictureToControl = 0
End Enum

<VB6Object("ActiveSplash.Constants_ClipBoard")> Public Enum Constants_ClipBoard
    ssCFBitmap = 2
    ssCFDIB = 8
    ssCFEMetafile = 14
    ssCFFiles = 15
    ssCFMetafile = 3
    ssCFPalette = 9
    ssCFRTF = -16639
    ssCFText = 1
End Enum

<VB6Object("ActiveSplash.Constants_DragOver")> Public Enum Constants_DragOver
    ssEnter = 0
    ssLeave = 1
    ssOver = 2
End Enum

<VB6Object("ActiveSplash.Constants_MousePointer")> Public Enum Constants_MousePointer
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

<VB6Object("ActiveSplash.Constants_OLEDrop")> Public Enum Constants_OLEDrop
    ssOLEDropManual = 1
    ssOLEDropNone = 0
End Enum

<VB6Object("ActiveSplash.Constants_OLEDropEffect")> Public Enum Constants_OLEDropEffect
    ssOLEDropEffectCopy = 1
    ssOLEDropEffectMove = 2
    ssOLEDropEffectNone = 0
    ssOLEDropEffectScroll = &H80000000
End Enum
#End Region

End Class
