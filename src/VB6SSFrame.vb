' Presents a frame control, derived from VB6Frame, that carries the member set of Threed.SSFrame.
' Each mouse override lets the base class handle the event first. It then hands the event by name
' to VB6SSCheck.DispatchMouseEvent. Down, move and up also set VB6Utils.IgnoreThisEvent before the
' base call. Most SSFrame-specific properties have a fixed getter. Their setter either passes the
' assigned value and that fixed value to VB6Errors.CheckSupportedValue, or calls
' VB6Errors.UnsupportedMember on every assignment. PictureBackground and PictureBackgroundStyle
' map onto the base class's background image members, and two widening conversions move the
' control to and from VB6Variant implicitly.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' ToolboxItem(False) hides the control from the designer toolbox, and Click is the event the
''' designer opens by default. The VB6Object attribute carries the Threed.SSFrame name, a pattern of
''' members to ignore, Caption as the default member, and default BackColor and ForeColor values for
''' whatever code reads this metadata.
''' </summary>
<ToolboxItem(False),
DefaultEvent("Click"),
VB6Object("Threed.SSFrame", IgnoreMembers:="MouseIcon|Picture*.", DefaultMember:="Caption", DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012")>
Public Class VB6SSFrame
    Inherits VB6Frame

    ''' <summary>
    ''' No code in this class raises this event; the Obsolete attribute flags every place that
    ''' references it.
    ''' </summary>
    <Obsolete("Evento não suportado. Sua chamada nunca será disparada."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
    Public Shadows Event MarqueeCycleBegin As VBLibrary.Events.VB6EventHandler
    <Obsolete("Evento não suportado. Sua chamada nunca será disparada."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
    Public Shadows Event MarqueeCycleEnd As VBLibrary.Events.VB6EventHandler
    ''' <summary>
    ''' Shadows hides any same-named event of VB6Frame, so handlers attached through a VB6SSFrame
    ''' reference bind to these declarations. The mouse overrides below pass these event names as
    ''' strings, so each string matches one of these declarations.
    ''' </summary>
    Public Shadows Event MouseDown As VBLibrary.Events.VB6MouseEventHandler
    ''' <summary>
    ''' MouseEnter and MouseExit use the by-value handler type, which lines up with the True flag
    ''' their overrides pass to DispatchMouseEvent; down, move and up use the regular handler type
    ''' and pass False.
    ''' </summary>
    Public Shadows Event MouseEnter As VB6ByValMouseEventHandler
    Public Shadows Event MouseExit As VB6ByValMouseEventHandler
    Public Shadows Event MouseMove As VBLibrary.Events.VB6MouseEventHandler
    Public Shadows Event MouseUp As VBLibrary.Events.VB6MouseEventHandler
    ''' <summary>
    ''' Like the marquee events, this one is declared only so that code using it still binds, and
    ''' nothing here raises it.
    ''' </summary>
    <Obsolete("Evento não suportado. Sua chamada nunca será disparada."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
    Public Shadows Event PictureFrameChanged As VBLibrary.Events.VB6EventHandler

    ''' <summary>
    ''' IgnoreThisEvent is assigned before MyBase.OnMouseDown, so the marker is already set while
    ''' the base class does its own handling. Dispatch to the SSFrame-level event comes last, after
    ''' the base has returned.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseDown"
        MyBase.OnMouseDown(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", False)
    End Sub

    ''' <summary>
    ''' Unlike down, move and up, enter sets no IgnoreThisEvent marker. The base runs first, then
    ''' the event is dispatched with the by-value flag.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub

    ''' <summary>
    ''' The Windows Forms MouseLeave notification is surfaced under the name MouseExit, which is the
    ''' event declared on this class rather than the framework's name.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
    End Sub

    ''' <summary>
    ''' Follows the same order as OnMouseDown (marker, base handling, dispatch), and it runs for
    ''' every pointer movement over the frame.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseMove"
        MyBase.OnMouseMove(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", False)
    End Sub

    ''' <summary>
    ''' Follows the same three steps as down and move, so a press and release pair goes through the
    ''' dispatcher as two separate named events.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseUp"
        MyBase.OnMouseUp(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", False)
    End Sub

    ''' <summary>
    ''' Declared Widening, so a VB6SSFrame converts to VB6Variant implicitly even under Option
    ''' Strict On; the generic ConvertFromType helper does the actual wrapping.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6SSFrame) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SSFrame)(obj)
    End Operator

    ''' <summary>
    ''' Also declared Widening, so assigning a VB6Variant to a VB6SSFrame variable needs no explicit
    ''' CType; whether the content actually converts is decided inside ConvertToType.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSFrame
        Return VB6Variant.ConvertToType(Of VB6SSFrame)(var)
    End Operator

    ''' <summary>
    ''' Passes the path straight to APIWrappers.PlayWaveFile; nothing here checks for an empty path
    ''' or a missing file first.
    ''' </summary>
    Public Shadows Sub PlaySoundFile(ByVal soundFile As String)
        APIWrappers.PlayWaveFile(soundFile)
    End Sub

    ''' <summary>
    ''' Sets the pattern for the unsupported properties that follow. The getter returns a fixed
    ''' value, and the setter hands the assigned value plus that same fixed value to
    ''' CheckSupportedValue, so reading back never reflects an assignment. Browsable(False) and the
    ''' Hidden serialization setting keep the property out of the property grid and out of
    ''' designer-generated code.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property ActiveColors As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "ActiveColors")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property Alignment As Threed.Constants_AlignFrameText
        Get
            Return Threed.Constants_AlignFrameText.ssTopLeft
        End Get
        Set(ByVal value As Threed.Constants_AlignFrameText)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_AlignFrameText.ssTopLeft, "Alignment")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property BackStyle As Threed.Constants_BackStyle
        Get
            Return Threed.Constants_BackStyle.ssOpaque
        End Get
        Set(ByVal value As Threed.Constants_BackStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_BackStyle.ssOpaque, "BackStyle")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property CaptionStyle As Threed.Constants_CaptionStyle
        Get
            Return Threed.Constants_CaptionStyle.ssStandard
        End Get
        Set(ByVal value As Threed.Constants_CaptionStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_CaptionStyle.ssStandard, "CaptionStyle")
        End Set
    End Property

    ''' <summary>
    ''' Shadows replaces the inherited Control.DataBindings for callers typed as VB6SSFrame. Through
    ''' such a reference it always reads Nothing, and Nothing is the value handed to the check as
    ''' the accepted one.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property DataBindings As VB6DataBindings
        Get
            Return Nothing
        End Get
        Set(ByVal value As VB6DataBindings)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "DataBindings")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property Font3D As Threed.Constants_Font3D
        Get
            Return Threed.Constants_Font3D.ssNoneFont3D
        End Get
        Set(ByVal value As Threed.Constants_Font3D)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_Font3D.ssNoneFont3D, "Font3D")
        End Set
    End Property

    ''' <summary>
    ''' Unlike the CheckSupportedValue setters, this setter never looks at value and calls
    ''' UnsupportedMember on every assignment, even when the assigned value is the 120 the getter
    ''' reports. MarqueeDirection, MarqueeScrollAmount, PictureAnimationDelay,
    ''' PictureAnimationEnabled, PictureFrame and both mask colour properties behave the same way.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property MarqueeDelay As Short
        Get
            Return 120
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeDelay")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property MarqueeDirection As Threed.Constants_MarqueeDirection
        Get
            Return Threed.Constants_MarqueeDirection.ssMDRightToLeft
        End Get
        Set(ByVal value As Threed.Constants_MarqueeDirection)
            VB6Errors.UnsupportedMember(Me, "MarqueeDirection")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property MarqueeScrollAmount As Short
        Get
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeScrollAmount")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property MarqueeStyle As Threed.Constants_MarqueeStyle
        Get
            Return Threed.Constants_MarqueeStyle.ssNoneMarquee
        End Get
        Set(ByVal value As Threed.Constants_MarqueeStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_MarqueeStyle.ssNoneMarquee, "MarqueeStyle")
        End Set
    End Property

    ''' <summary>
    ''' Returns the control itself, so member calls made through Object act on this same instance
    ''' rather than on a separate inner object.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."), VB6Annotation(WarningID:=VB6WarningID.[Object])> _
    Public Shadows ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' The getter always yields Nothing, so an image assigned here is never stored. Use
    ''' PictureBackground to actually show an image.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property Picture() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "Picture")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property PictureAlignment As Threed.Constants_PictureAlignment
        Get
            Return Threed.Constants_PictureAlignment.ssPALeftOfCaption
        End Get
        Set(ByVal value As Threed.Constants_PictureAlignment)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_PictureAlignment.ssPALeftOfCaption, "PictureAlignment")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property PictureAnimationCount As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureAnimationCount")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property PictureAnimationDelay As Short
        Get
            Return 60
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationDelay")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property PictureAnimationEnabled As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationEnabled")
        End Set
    End Property

    ''' <summary>
    ''' A direct pass-through to BackgroundImage, so setting either one changes the same image. The
    ''' DefaultValue of Nothing lets the designer leave an unset image out of generated code.
    ''' </summary>
    <Category("Appearance"), DefaultValue(GetType(Image), CStr(Nothing))> _
    Public Overloads Property PictureBackground As Image
        Get
            Return MyBase.BackgroundImage
        End Get
        Set(ByVal value As Image)
            MyBase.BackgroundImage = value
        End Set
    End Property

    <Category("Appearance"), DefaultValue(0)> _
    Public Overloads Property PictureBackgroundStyle As Threed.Constants_PictureBackgroundStyle
        Get
            ' Only Tile and Stretch have their own codes. Center, None, Zoom and any other layout
            ' all read back as ssCentered.
            Select Case MyBase.BackgroundImageLayout
                Case ImageLayout.Tile
                    Return Threed.Constants_PictureBackgroundStyle.ssTiled
                Case ImageLayout.Stretch
                    Return Threed.Constants_PictureBackgroundStyle.ssStretched
                Case Else
                    Return Threed.Constants_PictureBackgroundStyle.ssCentered
            End Select
        End Get
        Set(ByVal value As Threed.Constants_PictureBackgroundStyle)
            ' A value that matches none of these cases leaves BackgroundImageLayout unchanged,
            ' with no error raised.
            Select Case value
                Case Threed.Constants_PictureBackgroundStyle.ssCentered
                    MyBase.BackgroundImageLayout = ImageLayout.Center
                ' ssStretchedHiRes has no separate layout, so it is stored as Stretch. Setting
                ' ssStretchedHiRes and then reading the property back yields ssStretched, not the
                ' value that was assigned.
                Case Threed.Constants_PictureBackgroundStyle.ssStretched, Threed.Constants_PictureBackgroundStyle.ssStretchedHiRes
                    MyBase.BackgroundImageLayout = ImageLayout.Stretch
                Case Threed.Constants_PictureBackgroundStyle.ssTiled
                    MyBase.BackgroundImageLayout = ImageLayout.Tile
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property PictureBackgroundUseMask As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "PictureBackgroundUseMask")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property PictureFrame As Short
        Get
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureFrame")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property PictureFrames As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureFrames")
        End Set
    End Property

    ''' <summary>
    ''' Always reads Color.Black no matter what was assigned, and every assignment goes to
    ''' UnsupportedMember. PictureMaskColorSource below works the same way.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureMaskColor() As Color
        Get
            Return Color.Black
        End Get
        Set(ByVal value As Color)
            VB6Errors.UnsupportedMember(Me, "PictureMaskColor")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureMaskColorSource() As Color
        Get
            Return Color.Black
        End Get
        Set(ByVal value As Color)
            VB6Errors.UnsupportedMember(Me, "PictureMaskColorSource")
        End Set
    End Property

    ''' <summary>
    ''' Fixed at False, and False is the only value passed to the check as accepted.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureUseMask() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "PictureUseMask")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property ShadowColor As Threed.Constants_ShadowColor
        Get
            Return Threed.Constants_ShadowColor.ssDarkGrey
        End Get
        Set(ByVal value As Threed.Constants_ShadowColor)
            VB6Errors.CheckSupportedValue(Me, value, 0, "ShadowColor")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property ShadowStyle As Threed.Constants_ShadowStyle
        Get
            Return Threed.Constants_ShadowStyle.ssInsetShadow
        End Get
        Set(ByVal value As Threed.Constants_ShadowStyle)
            VB6Errors.CheckSupportedValue(Me, value, Threed.Constants_ShadowStyle.ssInsetShadow, "ShadowStyle")
        End Set
    End Property

    ''' <summary>
    ''' An auto-implemented property, so it simply holds whatever object is assigned.
    ''' StringConverter lets the property grid edit it as text, DefaultValue of Nothing keeps an
    ''' unset value out of designer code, and Overloads hides any base member with the same name and
    ''' signature.
    ''' </summary>
    <Category("Misc"), DefaultValue(CStr(Nothing)), TypeConverter(GetType(StringConverter))> _
    Public Overloads Property TagVariant As Object

    ''' <summary>
    ''' Follows the fixed-False pattern of the other unsupported flags, and CheckSupportedValue is
    ''' given False as the accepted value.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property Windowless As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "Windowless")
        End Set
    End Property

End Class
