''' <summary>
''' Gathers the fixed sets of named integer values used by the 3D controls as public enums nested in
''' one class. Each enum carries a VB6Object attribute whose string is "Threed." followed by the
''' enum's own name. The class has no fields or methods and holds no state, so callers reach each
''' set only through the Threed prefix. Meaning rests on the stored numbers, not on declaration
''' order, and several sets are sparse, reordered or bit-based. Every set except the clipboard
''' formats has a member at zero, which is the value an unassigned field of that enum type holds.
''' </summary>
Public Class Threed

    '*--------------------------------------------------------------
    '* Misc threed constants
    '*--------------------------------------------------------------
#Region "PictureMaskColorSource  - Picture Mask Color Source"
  '*--------------------------------------------------------------
  '* PictureMaskColorSource  - Picture Mask Color Source
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_PictureMaskColorSource")> Public Enum Constants_PictureMaskColorSource
      ''' <summary>
      ''' ssUseMaskColor is zero, so a field of this type that is never assigned holds it rather
      ''' than ssUseImage.
      ''' </summary>
      ssUseMaskColor = 0
      ssUseImage = 1
    End Enum
#End Region

#Region "PictureDnChange  - Picture Down Change"
  '*--------------------------------------------------------------
  '* PictureDnChange  - Picture Down Change
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_PictureDnChange")> Public Enum Constants_PictureDnChange
      ''' <summary>
      ''' The three choices are exclusive values from 0 to 2, not flags, with ssNoChange as the zero
      ''' default.
      ''' </summary>
      ssNoChange = 0
      ssDither = 1
      ssInvert = 2
    End Enum
#End Region

#Region "PictureBackgroundStyle  - Picture Background Style"
  '*--------------------------------------------------------------
  '* PictureBackgroundStyle  - Picture Background Style
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_PictureBackgroundStyle")> Public Enum Constants_PictureBackgroundStyle
      ''' <summary>
      ''' The members are listed out of numeric order. ssTiled is 2, and ssCentered, listed last, is
      ''' 0 and so is the unset value. Code that casts stored numbers back must go by these values,
      ''' not by the order shown.
      ''' </summary>
      ssTiled = 2
      ssStretched = 1
      ssStretchedHiRes = 3
      ssCentered = 0
    End Enum
#End Region

#Region "PictureAlignment  - Picture Alignment Justification"
  '*--------------------------------------------------------------
  '* PictureAlignment  - Picture Alignment Justification
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_PictureAlignment")> Public Enum Constants_PictureAlignment
      ''' <summary>
      ''' These numbers clash with Constants_Alignment, where left and right of caption are 9 and
      ''' 10. Casting between the two enums by number would turn ssPARightOfCaption (1) into
      ''' ssLeftMiddle.
      ''' </summary>
      ssPALeftOfCaption = 0
      ssPARightOfCaption = 1
      ssPAJustify = 2
    End Enum
#End Region

#Region "OLEDropEffect  - OLE Drop Effect"
  '*--------------------------------------------------------------
  '* OLEDropEffect  - OLE Drop Effect
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_OLEDropEffect")> Public Enum Constants_OLEDropEffect
      ''' <summary>
      ''' Copy (1) and Move (2) are separate bits, and the scroll value is the top bit of a 32-bit
      ''' Integer, which makes it negative. Copy Or Scroll gives &amp;H80000001, which is below
      ''' zero, so a test for scrolling must mask with And instead of comparing for equality or sign
      ''' alone.
      ''' </summary>
      ssOLEDropEffectNone = 0
      ssOLEDropEffectCopy = 1
      ssOLEDropEffectMove = 2
      ssOLEDropEffectScroll = &H80000000
    End Enum
#End Region

#Region "OLEDrop  - Controls OLE Drop"
  '*--------------------------------------------------------------
  '* OLEDrop  - Controls OLE Drop
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_OLEDrop")> Public Enum Constants_OLEDrop
      ''' <summary>
      ''' There are only two states, with ssOLEDropNone as the zero default.
      ''' </summary>
      ssOLEDropNone = 0
      ssOLEDropManual = 1
    End Enum
#End Region

#Region "OLEDrag  - Controls OLE Drag"
  '*--------------------------------------------------------------
  '* OLEDrag  - Controls OLE Drag
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_OLEDrag")> Public Enum Constants_OLEDrag
      ''' <summary>
      ''' Zero means manual here, while in Constants_OLEDrop zero means none, so equal numbers do
      ''' not carry equal meanings across the two sets.
      ''' </summary>
      ssOLEDragManual = 0
      ssOLEDragAutomatic = 1
    End Enum
#End Region

#Region "MarqueeStyle  - Marquee Style"
  '*--------------------------------------------------------------
  '* MarqueeStyle  - Marquee Style
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_MarqueeStyle")> Public Enum Constants_MarqueeStyle
      ''' <summary>
      ''' ssNoneMarquee sits at zero, and the four active styles run contiguously from 1 to 4, so
      ''' one range check covers every style that animates.
      ''' </summary>
      ssNoneMarquee = 0
      ssScrollingMarquee = 1
      ssSlidingMarquee = 2
      ssBlinkingMarquee = 3
      ssBouncingMarquee = 4
    End Enum
#End Region

#Region "MarqueeDirection  - Marquee Direction"
  '*--------------------------------------------------------------
  '* MarqueeDirection  - Marquee Direction
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_MarqueeDirection")> Public Enum Constants_MarqueeDirection
      ''' <summary>
      ''' This numbering differs from Constants_FloodType. Here right-to-left is 0 and left-to-right
      ''' is 1, while there they are 2 and 1 and zero means none, so converting between the two
      ''' needs an explicit mapping, not an offset.
      ''' </summary>
      ssMDRightToLeft = 0
      ssMDLeftToRight = 1
      ssMDTopToBottom = 2
      ssMDBottomToTop = 3
    End Enum
#End Region

#Region "FloodFillStyle  - Flood Fill Style"
  '*--------------------------------------------------------------
  '* FloodFillStyle  - Flood Fill Style
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_FloodFillStyle")> Public Enum Constants_FloodFillStyle
      ssSolid = 0
      ssSegmented = 1
    End Enum
#End Region

#Region "FloodType  - Flood Type"
  '*--------------------------------------------------------------
  '* FloodType  - Flood Type
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_FloodType")> Public Enum Constants_FloodType
      ''' <summary>
      ''' Zero is none, 1 to 4 are the four straight directions and 5 is the circle. Each is a
      ''' single choice, not a combinable flag.
      ''' </summary>
      ssNoneFlood = 0
      ssLeftToRight = 1
      ssRightToLeft = 2
      ssTopToBottom = 3
      ssBottomToTop = 4
      ssWideningCircle = 5
    End Enum
#End Region

#Region "ShapeSize  - Shape Size Interaction with 3D Control"
  '*--------------------------------------------------------------
  '* ShapeSize  - Shape Size Interaction with 3D Control
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_ShapeSize")> Public Enum Constants_ShapeSize
      ''' <summary>
      ''' The two values name opposite directions of sizing between the shape and the control, with
      ''' ssControlToShape as the zero default.
      ''' </summary>
      ssControlToShape = 0
      ssShapeToControl = 1
    End Enum
#End Region

#Region "ShadowStyle  - Shadow Style"
  '*--------------------------------------------------------------
  '* ShadowStyle  - Shadow Style
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_ShadowStyle")> Public Enum Constants_ShadowStyle
      ssInsetShadow = 0
      ssRaisedShadow = 1
    End Enum
#End Region

#Region "ShadowColor  - Shadow Color"
  '*--------------------------------------------------------------
  '* ShadowColor  - Shadow Color
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_ShadowColor")> Public Enum Constants_ShadowColor
      ''' <summary>
      ''' ssDarkGrey is zero, so an unset shadow color field holds it and not ssBlack.
      ''' </summary>
      ssDarkGrey = 0
      ssBlack = 1
    End Enum

#End Region

#Region "DragOver  - Drag Over"
  '*--------------------------------------------------------------
  '* DragOver  - Drag Over
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_DragOver")> Public Enum Constants_DragOver
      ''' <summary>
      ''' The numbers do not follow event order. Over, which comes between Enter and Leave, is 2, so
      ''' comparing these values numerically does not tell which state came first.
      ''' </summary>
      ssEnter = 0
      ssLeave = 1
      ssOver = 2
    End Enum
#End Region

#Region "Font3D  - 3d text effect"
  '*--------------------------------------------------------------
  '* Font3D  - 3D text effect
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_Font3D")> Public Enum Constants_Font3D
      ''' <summary>
      ''' Within 1 to 4 the raised pair comes first and the inset pair second, with light odd and
      ''' heavy even. ssDropShadow at 5 stands apart from both pairs.
      ''' </summary>
      ssNoneFont3D = 0
      ssRaisedLight = 1
      ssRaisedHeavy = 2
      ssInsetLight = 3
      ssInsetHeavy = 4
      ssDropShadow = 5
    End Enum
#End Region

#Region "CheckBoxValue  - Check Box Style"
  '*--------------------------------------------------------------
  '* CheckBoxValue  - Check Box Style
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_CheckBoxValue")> Public Enum Constants_CheckBoxValue
      ''' <summary>
      ''' Because there is a third state, this value is not a Boolean. CBool(ssCBGrayed) gives True,
      ''' the same as ssCBChecked, so a conversion loses the difference.
      ''' </summary>
      ssCBUnchecked = 0
      ssCBChecked = 1
      ssCBGrayed = 2
    End Enum
#End Region

#Region "ButtonStyle  - Command Button Style"
  '*--------------------------------------------------------------
  '* ButtonStyle  - Command Button Style
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_ButtonStyle")> Public Enum Constants_ButtonStyle
      ''' <summary>
      ''' ssFollowOS is the zero default. The other four styles are plain choices from 1 to 4.
      ''' </summary>
      ssFollowOS = 0
      ssWin95 = 1
      ssWin3X = 2
      ssActiveBorders = 3
      ssBorderless = 4
    End Enum
#End Region

#Region "Bevel   - Bevel Style"
  '*--------------------------------------------------------------
  '* Bevel   - Bevel Style
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_Bevel")> Public Enum Constants_Bevel
      ''' <summary>
      ''' ssNoneBevel is zero, so an unset bevel field holds no bevel.
      ''' </summary>
      ssNoneBevel = 0
      ssInsetBevel = 1
      ssRaisedBevel = 2
    End Enum
#End Region

#Region "BackStyle  - Background Fill Style"
  '*--------------------------------------------------------------
  '* BackStyle  - Background Fill Style
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_BackStyle")> Public Enum Constants_BackStyle
      ''' <summary>
      ''' ssOpaque is zero, so a field that is never set holds the opaque value.
      ''' </summary>
      ssOpaque = 0
      ssTransparent = 1
    End Enum
#End Region

#Region "Alignment  - Picture Alignment within it's container"
  '*--------------------------------------------------------------
  '* Alignment  - Picture Alignment within it's container
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_Alignment")> Public Enum Constants_Alignment
      ''' <summary>
      ''' Values 0 to 8 form a three-by-three grid where the value equals horizontal times 3 plus
      ''' vertical, counting Left=0, Right=1, Center=2 and Top=0, Middle=1, Bottom=2. For example,
      ''' ssRightMiddle is 1*3+1 = 4 and ssCenterBottom is 2*3+2 = 8.
      ''' </summary>
      ssLeftTop = 0
      ssLeftMiddle = 1
      ssLeftBottom = 2
      ssRightTop = 3
      ssRightMiddle = 4
      ssRightBottom = 5
      ssCenterTop = 6
      ssCenterMiddle = 7
      ssCenterBottom = 8
      ''' <summary>
      ''' Values 9 to 12 place the picture relative to the caption and fall outside the grid, so the
      ''' grid formula holds only for 0 to 8.
      ''' </summary>
      ssLeftOfCaption = 9
      ssRightOfCaption = 10
      ssTopOfCaption = 11
      ssBottomOfCaption = 12
    End Enum
#End Region

#Region "CaptionStyle - Wrapped caption orientation"
  '*--------------------------------------------------------------
  '* CaptionStyle - Wrapped caption orientation
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_CaptionStyle")> Public Enum Constants_CaptionStyle
      ''' <summary>
      ''' There are only two orientations, with ssStandard as the zero default.
      ''' </summary>
      ssStandard = 0
      ssWrapped = 1

    End Enum
#End Region

#Region "AlignTo  - Align Image to Caption"
  '*--------------------------------------------------------------
  '* AlignTo  - Align Image to Caption
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_AlignTo")> Public Enum Constants_AlignTo
      ''' <summary>
      ''' ssTextRight is zero and ssTextLeft is 1, the reverse of the left-first order used by the
      ''' alignment sets above.
      ''' </summary>
      ssTextRight = 0
      ssTextLeft = 1
    End Enum
#End Region

#Region "AlignFrameText - Align Frame Caption"
  '*--------------------------------------------------------------
  '* AlignFrameText - Align Frame Caption
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_AlignFrameText")> Public Enum Constants_AlignFrameText
      ''' <summary>
      ''' Each bottom value is its top counterpart plus 3, with the same horizontal order of left,
      ''' right, center. For example, ssTopCenter (2) plus 3 gives ssBottomCenter (5).
      ''' </summary>
      ssTopLeft = 0
      ssTopRight = 1
      ssTopCenter = 2
      ssBottomLeft = 3
      ssBottomRight = 4
      ssBottomCenter = 5
    End Enum
#End Region

#Region "AutoSizeButton  - Control contains command buttons"
  '*--------------------------------------------------------------
  '* AutoSizeButton  - Control contains command buttons
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_AutoSizeButton")> Public Enum Constants_AutoSizeButton
      ''' <summary>
      ''' Zero turns sizing off, and 1 and 2 name the two opposite directions of fitting.
      ''' </summary>
      ssNoneAutoSizeButton = 0
      ssPictureToButton = 1
      ssButtonToPicture = 2
    End Enum
#End Region

#Region "AutoSizePanel  - THREED ONLY. Auto sizes controls contained within a Panel"
    ''' <summary>
    ''' Zero is none, 1 and 2 fit one dimension each to the caption, and 3 sizes the children to the
    ''' panel. These are single choices, not flags, so width and height cannot be combined.
    ''' </summary>
    <VBLibrary.VB6Object("Threed.Constants_AutoSizePanel")> Public Enum Constants_AutoSizePanel
        ssNoneAutoSize = 0
        ssWidthToCaption = 1
        ssHeightToCaption = 2
        ssChildToPanel = 3
    End Enum
#End Region

#Region "ClipBoard - ClipBoard constants"
  '*--------------------------------------------------------------
  '* ClipBoard - ClipBoard constants
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_ClipBoard")> Public Enum Constants_ClipBoard
      ''' <summary>
      ''' The numbers have gaps, with 4 to 7 and 10 to 13 absent, so they cannot index an array or
      ''' drive a simple range loop.
      ''' </summary>
      ssCFText = 1
      ssCFBitmap = 2
      ssCFMetafile = 3
      ssCFDIB = 8
      ssCFPalette = 9
      ssCFEMetafile = 14
      ssCFFiles = 15
      ''' <summary>
      ''' Unlike the others this value is negative, so code that checks formats with a lower bound
      ''' or treats them as unsigned must handle it separately.
      ''' </summary>
      ssCFRTF = -16639
    End Enum
#End Region

#Region "Mouse Pointer - ButtonCtrl, FrameCtrl, ImageCtrl, LabelCtrl"
  '*--------------------------------------------------------------
  '* Mouse Pointer - ButtonCtrl, FrameCtrl, ImageCtrl, LabelCtrl
  '*--------------------------------------------------------------
    <VBLibrary.VB6Object("Threed.Constants_MousePointer")> Public Enum Constants_MousePointer
      ''' <summary>
      ''' Values 0 to 16 run without gaps.
      ''' </summary>
      ssDefault = 0
      ssArrow = 1
      ssCross = 2
      ssIBeam = 3
      ssIcon = 4
      ssSize = 5
      ssSizeNESW = 6
      ssSizeNS = 7
      ssSizeNWSE = 8
      ssSizeEW = 9
      ssUpArrow = 10
      ssHourglass = 11
      ssNoDrop = 12
      ssArrowHourglass = 13
      ssArrowQuestion = 14
      ssSizeAll = 15
      ssHand = 16
      ''' <summary>
      ''' ssCustom jumps to 99 after the contiguous run, so a check against 16 as the upper bound
      ''' would reject it.
      ''' </summary>
      ssCustom = 99
    End Enum
#End Region

#Region "SoundFlags - values of the Flags argument of the Sound() subroutine"
    ''' <summary>
    ''' ssPlaySystemSound is the single bit &amp;H20, so it can be tested with And. ssPlaySoundFile
    ''' is zero, meaning that bit is absent, and it cannot be detected with And.
    ''' </summary>
    <VBLibrary.VB6Object("Threed.Constants_SoundFlags")> Public Enum Constants_SoundFlags
        ssPlaySoundFile = 0
        ssPlaySystemSound = 32
    End Enum
#End Region
End Class
