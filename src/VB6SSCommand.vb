' Emulates the Threed SSCommand button on top of VB6CommandButton, adding the events, methods and
' properties that code written for that control expects. The press, move and release overrides
' first record the event's name in the shared VB6Utils.IgnoreThisEvent. Every mouse override then
' lets the base class handle the event and hands the event name to VB6SSCheck.DispatchMouseEvent,
' and validation is forwarded the same way through VB6Utils.DispatchValidate. Alignment values are
' translated between Constants_Alignment and the ContentAlignment values held in TextAlign and
' ImageAlign, and SetControlImage keeps TextAlign intact across the base image update. Most other
' properties are fixed: their getters return a constant and their setters only pass the assignment
' to VB6Errors.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Windows.Forms
Imports VBLibrary.Threed
Imports VBLibrary.Events
Imports VB = Microsoft.VisualBasic

''' <summary>
''' The VB6Object attribute names Value as the default member, supplies starting values for
''' BackColor and ForeColor, and lists AutoSize, MouseIcon and members matching Shape.* as ignored.
''' It also translates AutoSize to the AutoSize6 property declared below.
''' </summary>
<DefaultEvent("Click"), ToolboxItem(False), VB6Object("Threed.SSCommand", _
  DefaultMember:="Value", DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012", _
  IgnoreMembers:="AutoSize|MouseIcon|Shape.*", TranslateMembers:="AutoSize=AutoSize6")> _
Public Class VB6SSCommand
    Inherits VB6CommandButton



#Region "Eventos"

    ' Eventos não suportados (geram um aviso em tempo de compilação, e nunca são chamados)
    <Obsolete("Evento não suportado. Sua chamada nunca será disparada."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Event MarqueeCycleBegin As VB6EventHandler
    <Obsolete("Evento não suportado. Sua chamada nunca será disparada."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Event MarqueeCycleEnd As VB6EventHandler
    ''' <summary>
    ''' The strings passed by the overrides below match these event names, except that OnMouseLeave
    ''' uses MouseExit, so keep both sides in step when renaming an event.
    ''' </summary>
    Public Event MouseDown As VB6MouseEventHandler
    ''' <summary>
    ''' MouseEnter and MouseExit use the ByVal handler type, and their dispatch calls below pass
    ''' True as the third argument. The other three mouse events use VB6MouseEventHandler and pass
    ''' False.
    ''' </summary>
    Public Event MouseEnter As VB6ByValMouseEventHandler
    Public Event MouseExit As VB6ByValMouseEventHandler
    Public Event MouseMove As VB6MouseEventHandler
    Public Event MouseUp As VB6MouseEventHandler
    <Obsolete("Evento não suportado. Sua chamada nunca será disparada."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)>
    Public Event PictureFrameChanged As VB6EventHandler
    Public Event Validate As VB6CancelEventHandler

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Raises a click from code through the inherited PerformClick, so the Click handlers run
    ''' without any mouse input.
    ''' </summary>
    Sub DoClick()
        MyBase.PerformClick()
    End Sub

    ''' <summary>
    ''' Stores this event's name in the shared VB6Utils.IgnoreThisEvent before calling the base
    ''' handler, so the value is already in place while the base class processes the press. The
    ''' Threed-style MouseDown is dispatched only after the base handler returns. OnMouseMove and
    ''' OnMouseUp follow the same three-step order.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseDown"
        MyBase.OnMouseDown(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", False)
    End Sub

    ''' <summary>
    ''' Enter and leave notifications never touch VB6Utils.IgnoreThisEvent; they run the base
    ''' handler and then dispatch with True.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As EventArgs)
        MyBase.OnMouseEnter(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub

    ''' <summary>
    ''' The framework's MouseLeave notification is dispatched under the name MouseExit, matching the
    ''' event declared above rather than the framework's name.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(ByVal eventargs As EventArgs)
        MyBase.OnMouseLeave(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
    End Sub

    ''' <summary>
    ''' Same order as OnMouseDown. This runs for every pointer movement over the button, so anything
    ''' added here costs time on each move.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseMove"
        MyBase.OnMouseMove(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", False)
    End Sub

    ''' <summary>
    ''' As in OnMouseDown, the name is recorded before the base handler runs and the dispatch
    ''' follows it.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseUp"
        MyBase.OnMouseUp(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", False)
    End Sub

    ''' <summary>
    ''' The base handler runs first, then the same CancelEventArgs object goes to DispatchValidate.
    ''' That is the object the framework inspects after this method returns, so a Cancel set through
    ''' the dispatched Validate handlers reaches it.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' These widening conversions let an instance be assigned to or from a VB6Variant without an
    ''' explicit cast. Both directions delegate to the generic VB6Variant helpers with this class as
    ''' the type argument.
    ''' </summary>
    Shared Widening Operator CType(ByVal obj As VB6SSCommand) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SSCommand)(obj)
    End Operator

    ''' <summary>
    ''' When the variant holds something other than this control, the outcome is decided by
    ''' ConvertToType, not here.
    ''' </summary>
    Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSCommand
        Return VB6Variant.ConvertToType(Of VB6SSCommand)(var)
    End Operator

    ''' <summary>
    ''' Passes the path straight to APIWrappers.PlayWaveFile. Nothing of the button is passed along,
    ''' so the call reads and changes none of its state.
    ''' </summary>
    Sub PlaySoundFile(ByVal soundFile As String)
        APIWrappers.PlayWaveFile(soundFile)
    End Sub

    ''' <summary>
    ''' TextAlign is saved before the base image update and written back after it, so the text keeps
    ''' its alignment whatever the base does. While _insideSetControlImage is set, any nested call
    ''' returns at once instead of saving and restoring a second time.
    ''' </summary>
    Protected Overrides Sub SetControlImage()
        If Not _insideSetControlImage Then
            _insideSetControlImage = True
            Dim savedAlign As System.Drawing.ContentAlignment = TextAlign
            MyBase.SetControlImage()
            ' The flag is still set during this assignment, so if setting TextAlign leads back
            ' into SetControlImage, that call does nothing.
            TextAlign = savedAlign
            _insideSetControlImage = False
        End If
    End Sub

#End Region

#Region "Propriedades"

    ' Propriedades que sempre retornam o mesmo valor fixo, e que NÃO podem ser modificadas
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property ActiveColors() As Boolean
        Get
            ' The setter passes the assigned value to CheckSupportedValue together with the same
            ' constant this getter returns. Here False is therefore the value compared as the
            ' default, and the same pairing holds for every property below whose setter calls
            ' CheckSupportedValue.
            Return False
        End Get
        Set(ByVal Value As Boolean)
            VB6Errors.CheckSupportedValue(Me, Value, False, "ActiveColors")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property AutoRepeat() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            VB6Errors.CheckSupportedValue(Me, Value, False, "AutoRepeat")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property AutoSize6() As Constants_AutoSizeButton
        Get
            ' AutoSize6 receives the VB6 AutoSize member through the class attribute. The setter
            ' still reports under the name "AutoSize", which is the name the calling code used.
            Return Constants_AutoSizeButton.ssNoneAutoSizeButton
        End Get
        Set(ByVal Value As Constants_AutoSizeButton)
            VB6Errors.CheckSupportedValue(Me, Value, Constants_AutoSizeButton.ssNoneAutoSizeButton, "AutoSize")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property BackStyle() As Constants_BackStyle
        Get
            Return Constants_BackStyle.ssOpaque
        End Get
        Set(ByVal Value As Constants_BackStyle)
            VB6Errors.CheckSupportedValue(Me, Value, Constants_BackStyle.ssOpaque, "BackStyle")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property BevelWidth() As Short
        Get
            ' The bevel is fixed at 2, and the setter compares against the same literal, so a
            ' Short of 2 is the value matching the default.
            Return 2
        End Get
        Set(ByVal Value As Short)
            VB6Errors.CheckSupportedValue(Me, Value, 2, "BevelWidth")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property ButtonStyle() As Constants_ButtonStyle
        Get
            Return Constants_ButtonStyle.ssFollowOS
        End Get
        Set(ByVal Value As Constants_ButtonStyle)
            VB6Errors.CheckSupportedValue(Me, Value, Constants_ButtonStyle.ssFollowOS, "ButtonStyle")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property CaptionStyle() As Constants_CaptionStyle
        Get
            Return Constants_CaptionStyle.ssStandard
        End Get
        Set(ByVal Value As Constants_CaptionStyle)
            VB6Errors.CheckSupportedValue(Me, Value, Constants_CaptionStyle.ssStandard, "CaptionStyle")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property DataBindings() As VB6DataBindings
        Get
            ' DataBindings always reads as Nothing, and the setter's comparison value is also
            ' Nothing. Any bindings object assigned here is compared and then dropped, never
            ' stored.
            Return Nothing
        End Get
        Set(ByVal Value As VB6DataBindings)
            VB6Errors.CheckSupportedValue(Me, Value, Nothing, "DataBindings")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property Font3D() As Constants_Font3D
        Get
            Return Constants_Font3D.ssNoneFont3D
        End Get
        Set(ByVal Value As Constants_Font3D)
            VB6Errors.CheckSupportedValue(Me, Value, Constants_Font3D.ssNoneFont3D, "Font3D")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property MarqueeDelay() As Short
        Get
            ' Unlike the CheckSupportedValue setters, the MarqueeDelay, MarqueeDirection and
            ' MarqueeScrollAmount setters call UnsupportedMember without the value. Any
            ' assignment, even of 120, therefore goes down the same path.
            Return 120
        End Get
        Set(ByVal Value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeDelay")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property MarqueeDirection() As Constants_MarqueeDirection
        Get
            Return Constants_MarqueeDirection.ssMDRightToLeft
        End Get
        Set(ByVal Value As Constants_MarqueeDirection)
            VB6Errors.UnsupportedMember(Me, "MarqueeDirection")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property MarqueeScrollAmount() As Short
        Get
            Return 1
        End Get
        Set(ByVal Value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeScrollAmount")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property MarqueeStyle() As Constants_MarqueeStyle
        Get
            ' MarqueeStyle, by contrast, goes through CheckSupportedValue, so ssNoneMarquee is the
            ' value compared as the default.
            Return Constants_MarqueeStyle.ssNoneMarquee
        End Get
        Set(ByVal Value As Constants_MarqueeStyle)
            VB6Errors.CheckSupportedValue(Me, Value, Constants_MarqueeStyle.ssNoneMarquee, "MarqueeStyle")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."), VB6Annotation(WarningID:=VB6WarningID.Object)>
    ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself, so code that reaches through Object gets this same
            ' instance and its members.
            Return Me
        End Get
    End Property
    ''' <summary>
    ''' Outline is the only fixed-value property here marked Browsable(True). It shows in the
    ''' property grid but still always reads True and is hidden from designer serialization.
    ''' </summary>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property Outline() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            VB6Errors.CheckSupportedValue(Me, Value, True, "Outline")
        End Set
    End Property

    <Category("Appearance"), _
    DefaultValue(GetType(System.Drawing.Image), Nothing), Localizable(True), _
    VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Overloads Property Picture() As System.Drawing.Image
        Get
            ' The getter returns the base value directly. Style is not consulted, so changing
            ' Style elsewhere does not change what this reads.
            Return MyBase.Picture
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' Style is switched before the image is stored: Nothing selects vbButtonStandard and
            ' any image selects vbButtonGraphical. The button's style therefore tracks whether a
            ' picture is present, and clearing the picture returns it to the standard style.
            Style = If(value Is Nothing, VBRUN.ButtonConstants.vbButtonStandard, VBRUN.ButtonConstants.vbButtonGraphical)
            MyBase.Picture = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the last value given to PictureAlignment. The getter returns this stored value and
    ''' never derives it from ImageAlign.
    ''' </summary>
    Private _pictureAlignment As Constants_Alignment = Constants_Alignment.ssCenterMiddle
    Public Property PictureAlignment() As Constants_Alignment
        Get
            Return _pictureAlignment
        End Get
        Set(ByVal value As Constants_Alignment)
            ' The four caption-relative values collapse onto fixed positions. ssLeftOfCaption and
            ' ssLeftMiddle both give MiddleLeft, ssRightOfCaption gives MiddleRight,
            ' ssTopOfCaption gives TopCenter and ssBottomOfCaption gives BottomCenter. A value
            ' outside the listed cases leaves ImageAlign unchanged.
            Select Case value
                Case Constants_Alignment.ssLeftTop
                    ImageAlign = System.Drawing.ContentAlignment.TopLeft
                Case Constants_Alignment.ssLeftMiddle, Constants_Alignment.ssLeftOfCaption
                    ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
                Case Constants_Alignment.ssLeftBottom
                    ImageAlign = System.Drawing.ContentAlignment.BottomLeft
                Case Constants_Alignment.ssRightTop
                    ImageAlign = System.Drawing.ContentAlignment.TopRight
                Case Constants_Alignment.ssRightMiddle, Constants_Alignment.ssRightOfCaption
                    ImageAlign = System.Drawing.ContentAlignment.MiddleRight
                Case Constants_Alignment.ssRightBottom
                    ImageAlign = System.Drawing.ContentAlignment.BottomRight
                Case Constants_Alignment.ssCenterTop, Constants_Alignment.ssTopOfCaption
                    ImageAlign = System.Drawing.ContentAlignment.TopCenter
                Case Constants_Alignment.ssCenterMiddle
                    ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
                Case Constants_Alignment.ssCenterBottom, Constants_Alignment.ssBottomOfCaption
                    ImageAlign = System.Drawing.ContentAlignment.BottomCenter
            End Select
            ' The value is stored after the mapping even when no case matched. For example,
            ' setting ssLeftOfCaption and reading it back gives ssLeftOfCaption, not ssLeftMiddle,
            ' although ImageAlign holds MiddleLeft either way.
            Me._pictureAlignment = value
        End Set
    End Property

    ''' <summary>
    ''' Re-entry flag for SetControlImage. It is True only while that override is between saving and
    ''' restoring TextAlign.
    ''' </summary>
    Private _insideSetControlImage As Boolean
    ' redefine a conversão das constantes ContentAlignment do .NET para as constantes Threed.Constants_Alignment do VB6
    Overloads Property Alignment() As Constants_Alignment
        Get
            ' Each of the nine ContentAlignment values maps back to its Constants_Alignment
            ' counterpart. Case Else only catches a TextAlign outside those nine and reports it as
            ' ssLeftTop.
            Select Case TextAlign
                Case System.Drawing.ContentAlignment.TopLeft
                    Return Constants_Alignment.ssLeftTop
                Case System.Drawing.ContentAlignment.MiddleLeft
                    Return Constants_Alignment.ssLeftMiddle
                Case System.Drawing.ContentAlignment.BottomLeft
                    Return Constants_Alignment.ssLeftBottom
                Case System.Drawing.ContentAlignment.TopRight
                    Return Constants_Alignment.ssRightTop
                Case System.Drawing.ContentAlignment.MiddleRight
                    Return Constants_Alignment.ssRightMiddle
                Case System.Drawing.ContentAlignment.BottomRight
                    Return Constants_Alignment.ssRightBottom
                Case System.Drawing.ContentAlignment.TopCenter
                    Return Constants_Alignment.ssCenterTop
                Case System.Drawing.ContentAlignment.MiddleCenter
                    Return Constants_Alignment.ssCenterMiddle
                Case System.Drawing.ContentAlignment.BottomCenter
                    Return Constants_Alignment.ssCenterBottom
                Case Else
                    Return Constants_Alignment.ssLeftTop
            End Select
        End Get
        Set(ByVal Value As Constants_Alignment)
            ' Unlike PictureAlignment, this setter has no case for the caption-relative values,
            ' and there is no stored copy. Assigning ssLeftOfCaption leaves TextAlign as it was,
            ' so the getter then reports the earlier alignment, while ssCenterBottom sets
            ' BottomCenter and reads back as ssCenterBottom.
            Select Case Value
                Case Constants_Alignment.ssLeftTop
                    TextAlign = System.Drawing.ContentAlignment.TopLeft
                Case Constants_Alignment.ssLeftMiddle
                    TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                Case Constants_Alignment.ssLeftBottom
                    TextAlign = System.Drawing.ContentAlignment.BottomLeft
                Case Constants_Alignment.ssRightTop
                    TextAlign = System.Drawing.ContentAlignment.TopRight
                Case Constants_Alignment.ssRightMiddle
                    TextAlign = System.Drawing.ContentAlignment.MiddleRight
                Case Constants_Alignment.ssRightBottom
                    TextAlign = System.Drawing.ContentAlignment.BottomRight
                Case Constants_Alignment.ssCenterTop
                    TextAlign = System.Drawing.ContentAlignment.TopCenter
                Case Constants_Alignment.ssCenterMiddle
                    TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                Case Constants_Alignment.ssCenterBottom
                    TextAlign = System.Drawing.ContentAlignment.BottomCenter
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureAnimationCount() As Short
        Get
            Return 0
        End Get
        Set(ByVal Value As Short)
            VB6Errors.CheckSupportedValue(Me, Value, 0, "PictureAnimationCount")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureAnimationDelay() As Short
        Get
            Return 60
        End Get
        Set(ByVal Value As Short)
            ' PictureAnimationDelay, PictureAnimationEnabled and PictureFrame use
            ' UnsupportedMember, like the marquee timing setters. Their getters' constants (60,
            ' True and 1) are never compared against an assigned value.
            VB6Errors.UnsupportedMember(Me, "PictureAnimationDelay")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureAnimationEnabled() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationEnabled")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureDisabled() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            ' PictureDisabled and PictureDn always read as Nothing, and the setter only compares
            ' the value. An image for the disabled or pressed state is never kept.
            VB6Errors.CheckSupportedValue(Me, Value, Nothing, "PictureDisabled")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureDisabledFrames() As Short
        Get
            Return 0
        End Get
        Set(ByVal Value As Short)
            VB6Errors.CheckSupportedValue(Me, Value, 0, "PictureDisabledFrames")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureDn() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            VB6Errors.CheckSupportedValue(Me, Value, Nothing, "PictureDn")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureDnFrames() As Short
        Get
            Return 0
        End Get
        Set(ByVal Value As Short)
            VB6Errors.CheckSupportedValue(Me, Value, 0, "PictureDnFrames")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureFrame() As Short
        Get
            Return 1
        End Get
        Set(ByVal Value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureFrame")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property PictureFrames() As Short
        Get
            Return 0
        End Get
        Set(ByVal Value As Short)
            VB6Errors.CheckSupportedValue(Me, Value, 0, "PictureFrames")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Property PictureMaskColor() As System.Drawing.Color
        Get
            ' PictureMaskColor and PictureMaskColorSource both read and write the inherited
            ' MaskColor. A colour written through one is what the other returns, since there is no
            ' separate source colour.
            Return MaskColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MaskColor = Value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Property PictureMaskColorSource() As System.Drawing.Color
        Get
            Return MaskColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MaskColor = Value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Property PictureUseMask() As Boolean
        Get
            ' Forwards directly to the inherited UseMaskColor, with no conversion and no stored
            ' copy.
            Return UseMaskColor
        End Get
        Set(ByVal Value As Boolean)
            UseMaskColor = Value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property RoundedCorners() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            VB6Errors.CheckSupportedValue(Me, Value, True, "RoundedCorners")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property Shape() As System.Drawing.Image
        Get
            ' The class attribute lists Shape.* among ignored members. The property still exists,
            ' so direct uses compile and read Nothing.
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            VB6Errors.CheckSupportedValue(Me, Value, Nothing, "Shape")
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property ShapeSize() As Constants_ShapeSize
        Get
            Return Constants_ShapeSize.ssControlToShape
        End Get
        Set(ByVal Value As Constants_ShapeSize)
            VB6Errors.CheckSupportedValue(Me, Value, Constants_ShapeSize.ssControlToShape, "ShapeSize")
        End Set
    End Property
    ''' <summary>
    ''' TagVariant holds any object, not just a string. The StringConverter lets the designer edit
    ''' it as text, and because the default is Nothing, an unset value is treated as default and
    ''' left out of designer serialization.
    ''' </summary>
    <Category("Misc"), TypeConverter(GetType(StringConverter)), DefaultValue(CStr(Nothing))>
    Property TagVariant() As Object
        Get
            Return _TagVariant
        End Get
        Set(ByVal Value As Object)
            _TagVariant = Value
        End Set
    End Property
    ''' <summary>
    ''' Backing field for TagVariant. It starts as Nothing and is changed only through that
    ''' property.
    ''' </summary>
    Private _TagVariant As Object
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Overloads Property Windowless() As Boolean
        Get
            ' Always reads False, which is also the value the setter compares as the default.
            Return False
        End Get
        Set(ByVal Value As Boolean)
            VB6Errors.CheckSupportedValue(Me, Value, False, "Windowless")
        End Set
    End Property
#End Region
End Class
