' Emulates a VB6 Threed SSRibbon toggle button as a WinForms control built on VB6CheckBox, kept in
' graphical style so its checked state shows as a pressed button. The pressed state is exposed as
' a Boolean Value over the base's checkbox constants. OnCheckedChanged uses the GroupNumber and
' GroupAllowAllUp fields to keep sibling ribbons on the same parent mutually exclusive, and it
' re-enters itself through Value assignments. Click and mouse notifications are re-raised under
' their VB6 names through shared dispatchers. Most VB6-only appearance members return a fixed
' default and send assignments to VB6Errors, while alignment, picture and mask members are
' translated onto ButtonBase properties.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports VBLibrary.Threed

''' <summary>
''' The GroupAllowAllUp=True and GroupNumber=1 defaults listed here match the field initializers and
''' the DefaultValue attributes on the two properties, so all three must be changed together.
''' TranslateMembers maps the VB6 AutoSize name onto the AutoSize6 property further down.
''' </summary>
<DefaultEvent("Click")> _
<ToolboxItem(False)> _
<VB6Object("Threed.SSRibbon", DefaultMember:="Value", DefaultPropertyValues:="BackColor=&H8000000F,GroupAllowAllUp=True,GroupNumber=1", IgnoreMembers:="AutoSize|MouseIcon|Picture.+|Shape.*", TranslateMembers:="AutoSize=AutoSize6")> _
    Public Class VB6SSRibbon
    Inherits VB6CheckBox

    ''' <summary>
    ''' Backing store for TagVariant. It holds any object assigned in code, unchanged; the
    ''' StringConverter on the property only affects editing in the property grid.
    ''' </summary>
    Private _TagVariant As Object

    ''' <summary>
    ''' Read only by the button whose state is changing, inside its own OnCheckedChanged. A
    ''' sibling's setting matters only when that sibling's handler runs.
    ''' </summary>
    Private _groupAllowAllUp As Boolean = True
    ''' <summary>
    ''' Zero takes the button out of both group rules in OnCheckedChanged, so it toggles
    ''' independently. Any other Short value, negative ones included, forms an ordinary group.
    ''' </summary>
    Private _groupNumber As Short = 1

#Region "Events"

    ''' <summary>
    ''' Shadows the base Click so that VB6 handlers receive the pressed state as a Short passed by
    ''' reference. It is raised by name through VB6ByrefShortEventDispatcher in OnClickEvent.
    ''' </summary>
    Public Shadows Event Click As VBLibrary.Events.VB6ByrefShortEventHandler

    ''' <summary>
    ''' Nothing in this class raises MarqueeCycleBegin, MarqueeCycleEnd or PictureFrameChanged. They
    ''' are declared only so that handlers written for the VB6 control still bind.
    ''' </summary>
    <Obsolete("Evento não suportado. Sua chamada nunca será disparada.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
    Public Shadows Event MarqueeCycleBegin As VBLibrary.Events.VB6EventHandler

    <Obsolete("Evento não suportado. Sua chamada nunca será disparada.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
    Public Shadows Event MarqueeCycleEnd As VBLibrary.Events.VB6EventHandler

    ''' <summary>
    ''' MouseEnter and MouseExit use VB6ByValMouseEventHandler, while the down, move and up events
    ''' use the VB6 mouse handler. That split matches the True/False flag passed to
    ''' DispatchMouseEvent in the overrides below.
    ''' </summary>
    Public Shadows Event MouseDown As VBLibrary.Events.VB6MouseEventHandler
    Public Shadows Event MouseEnter As VB6ByValMouseEventHandler
    Public Shadows Event MouseExit As VB6ByValMouseEventHandler
    Public Shadows Event MouseMove As VBLibrary.Events.VB6MouseEventHandler
    Public Shadows Event MouseUp As VBLibrary.Events.VB6MouseEventHandler

    <Obsolete("Evento não suportado. Sua chamada nunca será disparada.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedEvent)> _
    Public Shadows Event PictureFrameChanged As VBLibrary.Events.VB6EventHandler

    ''' <summary>
    ''' Forces the base into graphical style at construction. The shadowing Style property below
    ''' ignores later assignments, so this is the only place the base style is set.
    ''' </summary>
    Public Sub New()
        MyBase.Style = VBRUN.ButtonConstants.vbButtonGraphical
    End Sub

    ''' <summary>
    ''' With GroupAllowAllUp False, the only pressed button of a group is pressed again before the
    ''' base handler runs, so its release raises nothing. Otherwise runs the base handler first,
    ''' then enforces the group rule only when this button becomes pressed. Releasing a button
    ''' never touches its neighbours. Every other pressed VB6SSRibbon on
    ''' the same parent with the same GroupNumber is released, so at most one button per group stays
    ''' down.
    ''' </summary>
    Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
        ' Shared by both passes below. Each pass fetches the sibling collection again, because the
        ' state may have changed between them.
        Dim controls As VB6ControlCollection
        ' The keep-down rule applies only on a release, in a group other than zero, when this
        ' button's own GroupAllowAllUp is False.
        If Not Value AndAlso Not GroupAllowAllUp AndAlso GroupNumber <> 0 Then
            Dim anyDown As Boolean = False
            ' When no collection comes back, anyDown stays False and the button is pushed down
            ' again. With GroupAllowAllUp False, such a button therefore cannot be released.
            controls = VB6Utils.GetControlsOnSameParent(Me)
            If controls IsNot Nothing Then
                For Each ctrl As Object In controls
                    Dim ribbon As VB6SSRibbon = TryCast(ctrl, VB6SSRibbon)
                    ' Only other VB6SSRibbon instances in the same group count. Controls of other
                    ' types are skipped by the TryCast.
                    If ribbon IsNot Nothing AndAlso ribbon IsNot Me AndAlso ribbon.GroupNumber = GroupNumber AndAlso ribbon.Value Then
                        anyDown = True
                        Exit For
                    End If
                Next
            End If
            If Not anyDown Then
                ' This assignment re-enters OnCheckedChanged with Value True. That call runs the
                ' base handler and the release loop, which finds no other pressed button. The
                ' Return then stops the outer call from also reporting the release. Example: group
                ' 1 with B the only one down, and B clicked: Value goes False, the scan finds
                ' nothing, and B is pressed again.
                Value = True
                Return
            End If
        End If
        ' Reached on every press, and on any release that passed the rule above. The base handler
        ' therefore sees releases as well as presses.
        MyBase.OnCheckedChanged(e)
        If Value Then
            ' Example with A, B and C in group 1 and B down: pressing A reaches here with Value
            ' True. The loop finds B and sets B.Value to False. B's own handler then sees A down,
            ' so B's release goes through to its base handler. C is skipped because it is not
            ' pressed.
            controls = VB6Utils.GetControlsOnSameParent(Me)
            If controls IsNot Nothing Then
                For Each ctrl As Object In controls
                    Dim ribbon As VB6SSRibbon = TryCast(ctrl, VB6SSRibbon)
                    ' GroupNumber <> 0 is tested per item but depends only on this button. In
                    ' group 0 nothing is ever released.
                    If ribbon IsNot Nothing AndAlso ribbon.GroupNumber = GroupNumber AndAlso ribbon.Value AndAlso ribbon IsNot Me AndAlso GroupNumber <> 0 Then
                        ' This assignment re-enters OnCheckedChanged on the sibling, but there
                        ' Value is False and this button is already down, so nothing
                        ' cascades.
                        ribbon.Value = False
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Evento click
    ''' </summary>
    Protected Overrides Sub OnClickEvent()
        ' The local name hides the Value property inside this method. CShort of a Boolean gives -1
        ' for pressed and 0 for released, so VB6 handlers receive those numbers.
        Dim Value As Short = CShort(Me.Value)

        ' The local is passed by name-based dispatch. Any change a handler makes to the argument
        ' stays in the local and is not written back to Value here.
        VBLibrary.Events.VB6ByrefShortEventDispatcher.Raise(Me, "Click", Value)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' IgnoreThisEvent is set to the event's name before the base handler runs. The VB6 event
        ' is then raised after the base handler through VB6SSCheck's shared dispatcher. The move
        ' and up overrides follow the same order.
        VB6Utils.IgnoreThisEvent = "MouseDown"
        MyBase.OnMouseDown(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", False)
    End Sub

    ''' <summary>
    ''' Enter and leave do not set IgnoreThisEvent, unlike down, move and up. They pass True as the
    ''' third argument, which matches their ByVal handler declarations.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        ' The WinForms MouseLeave notification is raised under the VB6 name MouseExit, matching
        ' the event declared above.
        VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseMove"
        MyBase.OnMouseMove(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", False)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseUp"
        MyBase.OnMouseUp(e)
        VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", False)
    End Sub

    ''' <summary>
    ''' Widening conversions let a VB6SSRibbon be assigned to or from a VB6Variant without an
    ''' explicit cast under Option Strict. Both directions go through VB6Variant's generic
    ''' conversion helpers.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6SSRibbon) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SSRibbon)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSRibbon
        Return VB6Variant.ConvertToType(Of VB6SSRibbon)(var)
    End Operator

#End Region

#Region "Properties"

    ''' <summary>
    ''' Pattern for the unsupported properties below: the getter returns the VB6 default. The setter
    ''' hands the value, that default and the VB6 property name to VB6Errors.CheckSupportedValue.
    ''' Browsable(False) and the Hidden serialization setting keep these members out of the property
    ''' grid and out of designer code.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Property ActiveColors() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "ActiveColors")
        End Set
    End Property

    ''' <summary>
    ''' Alinhamento de texto.
    ''' </summary>
    Public Shadows Property Alignment() As Threed.Constants_Alignment
        Get
            ' Maps the nine ContentAlignment values one to one onto the grid constants. Example:
            ' MiddleRight reads as ssRightMiddle. Any other value is logged and read as ssLeftTop.
            Select Case Me.TextAlign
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
                    Debug.WriteLine("Alinhamento de texto inexistente")
                    Return Threed.Constants_Alignment.ssLeftTop
            End Select
        End Get
        Set(ByVal value As Threed.Constants_Alignment)
            ' Only the nine grid constants are handled. Other Constants_Alignment values, such as
            ' ssLeftOfCaption, leave TextAlign unchanged.
            Select Case value
                Case Constants_Alignment.ssLeftTop
                    Me.TextAlign = System.Drawing.ContentAlignment.TopLeft
                Case Constants_Alignment.ssLeftMiddle
                    Me.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                Case Constants_Alignment.ssLeftBottom
                    Me.TextAlign = System.Drawing.ContentAlignment.BottomLeft
                Case Constants_Alignment.ssRightTop
                    Me.TextAlign = System.Drawing.ContentAlignment.TopRight
                Case Constants_Alignment.ssRightMiddle
                    Me.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                Case Constants_Alignment.ssRightBottom
                    Me.TextAlign = System.Drawing.ContentAlignment.BottomRight
                Case Constants_Alignment.ssCenterTop
                    Me.TextAlign = System.Drawing.ContentAlignment.TopCenter
                Case Constants_Alignment.ssCenterMiddle
                    Me.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                Case Constants_Alignment.ssCenterBottom
                    Me.TextAlign = System.Drawing.ContentAlignment.BottomCenter
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Named AutoSize6 so it does not collide with the WinForms AutoSize. The VB6 name "AutoSize"
    ''' is still passed to the check, so messages refer to the VB6 property.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property AutoSize6() As Threed.Constants_AutoSizeButton
        Get
            Return Constants_AutoSizeButton.ssNoneAutoSizeButton
        End Get
        Set(ByVal value As Threed.Constants_AutoSizeButton)
            VB6Errors.CheckSupportedValue(Me, value, Constants_AutoSizeButton.ssNoneAutoSizeButton, "AutoSize")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property BackStyle() As Threed.Constants_BackStyle
        Get
            Return Constants_BackStyle.ssOpaque
        End Get
        Set(ByVal value As Threed.Constants_BackStyle)
            VB6Errors.CheckSupportedValue(Me, value, Constants_BackStyle.ssOpaque, "BackStyle")
        End Set
    End Property

    ''' <summary>
    ''' BevelWidth is fixed at 2. Assignments are checked against 2 and never stored.
    ''' </summary>
    <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
   <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property BevelWidth() As Short
        Get
            Return 2
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 2, "BevelWidth")
        End Set
    End Property


    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property ButtonStyle() As Threed.Constants_ButtonStyle
        Get
            Return Constants_ButtonStyle.ssFollowOS
        End Get
        Set(ByVal value As Threed.Constants_ButtonStyle)
            VB6Errors.CheckSupportedValue(Me, value, Constants_ButtonStyle.ssFollowOS, "ButtonStyle")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property CaptionStyle() As Threed.Constants_CaptionStyle
        Get
            Return Constants_CaptionStyle.ssStandard
        End Get
        Set(ByVal value As Threed.Constants_CaptionStyle)
            VB6Errors.CheckSupportedValue(Me, value, Constants_CaptionStyle.ssStandard, "CaptionStyle")
        End Set
    End Property

    ''' <summary>
    ''' Shadows Control.DataBindings only for references typed as VB6SSRibbon. Code that reaches
    ''' this control through a Control reference still gets the WinForms bindings collection.
    ''' </summary>
    <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
   <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
   Public Shadows Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
        Set(ByVal value As VB6DataBindings)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "DataBindings")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property Font3D() As Threed.Constants_Font3D
        Get
            Return Constants_Font3D.ssNoneFont3D
        End Get
        Set(ByVal value As Threed.Constants_Font3D)
            VB6Errors.CheckSupportedValue(Me, value, Constants_Font3D.ssNoneFont3D, "Font3D")
        End Set
    End Property

    ''' <summary>
    ''' Quando o NroGrupo é igual para mais de um botão e essa propriedade é
    ''' verdadeira, pode ser desmarcado ao clicar sobre ele outra vez. Caso
    ''' contrário, só pode ser substituído por outro botão do mesmo grupo.
    ''' </summary>
    <Category("Behavior"), DefaultValue(True)> _
    Public Property GroupAllowAllUp() As Boolean
        Get
            Return _groupAllowAllUp
        End Get
        Set(ByVal value As Boolean)
            _groupAllowAllUp = value
        End Set
    End Property

    ''' <summary>
    ''' Número de grupo ao qual o botão pertence (1 por default). Use esta propriedade 
    ''' quando tiver vários botões pertencendo a diferentes grupos em um formulário.
    ''' </summary>
    <Category("Behavior"), DefaultValue(1)> _
    Public Property GroupNumber() As Short
        Get
            Return _groupNumber
        End Get
        Set(ByVal value As Short)
            _groupNumber = value
        End Set
    End Property

    ''' <summary>
    ''' MarqueeDelay and the other Marquee setters below call VB6Errors.UnsupportedMember for any
    ''' value, the default included, unlike the CheckSupportedValue properties. MarqueeStyle uses
    ''' CheckSupportedValue instead.
    ''' </summary>
    <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property MarqueeDelay() As Short
        Get
            Return 120
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeDelay")
        End Set
    End Property

    <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property MarqueeDirection() As Threed.Constants_MarqueeDirection
        Get
            Return Constants_MarqueeDirection.ssMDRightToLeft
        End Get
        Set(ByVal value As Threed.Constants_MarqueeDirection)
            VB6Errors.UnsupportedMember(Me, "MarqueeDirection")
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property MarqueeScrollAmount() As Short
        Get
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "MarqueeScrollAmount")
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property MarqueeStyle() As Threed.Constants_MarqueeStyle
        Get
            Return Constants_MarqueeStyle.ssNoneMarquee
        End Get
        Set(ByVal value As Threed.Constants_MarqueeStyle)
            VB6Errors.CheckSupportedValue(Me, value, Constants_MarqueeStyle.ssNoneMarquee, "MarqueeStyle")
        End Set
    End Property

    ''' <summary>
    ''' Está propriedade retorna uma referência ao próprio controle.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle.")> _
    <VB6Annotation(WarningID:=VB6WarningID.[Object])> _
    Public Shadows ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself, so VB6 code that reaches the underlying object through
            ' .Object keeps working on this instance.
            Return Me
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Overloads Property Outline() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, True, "Outline")
        End Set
    End Property

    ''' <summary>
    ''' Imagem do botão.
    ''' </summary>
    <Category("Appearance"), _
    Localizable(True), _
    VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1), _
    DefaultValue(GetType(Image), Nothing)> _
    Public Overloads Property Picture() As Image
        Get
            ' Passes straight through to the base Picture. It is redeclared to attach the
            ' binary-property and design attributes; a Nothing value matches the declared default.
            Return MyBase.Picture
        End Get
        Set(ByVal value As Image)
            MyBase.Picture = value
        End Set
    End Property

    ''' <summary>
    ''' Alinhamento da imagem.
    ''' </summary>
    Private _pictureAlignment As Threed.Constants_Alignment = Threed.Constants_Alignment.ssCenterMiddle
    ''' <summary>
    ''' The getter returns the stored constant, not one derived from ImageAlign. Example:
    ''' ssLeftOfCaption sets ImageAlign to MiddleLeft but still reads back as ssLeftOfCaption. The
    ''' field default ssCenterMiddle matches the WinForms MiddleCenter default for ImageAlign.
    ''' </summary>
    Public Property PictureAlignment() As Threed.Constants_Alignment
        Get
            Return Me._pictureAlignment
        End Get
        Set(ByVal value As Threed.Constants_Alignment)
            Select Case value
                Case Constants_Alignment.ssLeftTop
                    Me.ImageAlign = ContentAlignment.TopLeft
                ' The four caption-relative constants are approximated by the nearest edge
                ' position. The caption itself is not moved.
                Case Constants_Alignment.ssLeftMiddle, Constants_Alignment.ssLeftOfCaption
                    Me.ImageAlign = ContentAlignment.MiddleLeft
                Case Constants_Alignment.ssLeftBottom
                    Me.ImageAlign = ContentAlignment.BottomLeft
                Case Constants_Alignment.ssRightTop
                    Me.ImageAlign = ContentAlignment.TopRight
                Case Constants_Alignment.ssRightMiddle, Constants_Alignment.ssRightOfCaption
                    Me.ImageAlign = ContentAlignment.MiddleRight
                Case Constants_Alignment.ssRightBottom
                    Me.ImageAlign = ContentAlignment.BottomRight
                Case Constants_Alignment.ssCenterTop, Constants_Alignment.ssTopOfCaption
                    Me.ImageAlign = ContentAlignment.TopCenter
                Case Constants_Alignment.ssCenterMiddle
                    Me.ImageAlign = ContentAlignment.MiddleCenter
                Case Constants_Alignment.ssCenterBottom, Constants_Alignment.ssBottomOfCaption
                    Me.ImageAlign = ContentAlignment.BottomCenter
            End Select
            ' Stored even when no case matched. An unlisted value then reads back while ImageAlign
            ' keeps its previous setting.
            Me._pictureAlignment = value
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property PictureAnimationCount() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureAnimationCount")
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property PictureAnimationDelay() As Short
        Get
            Return 60
        End Get
        Set(ByVal value As Short)
            ' Like the Marquee setters, PictureAnimationDelay, PictureAnimationEnabled and
            ' PictureFrame call UnsupportedMember whatever value is assigned.
            VB6Errors.UnsupportedMember(Me, "PictureAnimationDelay")
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property PictureAnimationEnabled() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.UnsupportedMember(Me, "PictureAnimationEnabled")
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property PictureDisabled() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "PictureDisabled")
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property PictureDisabledFrames() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureDisabledFrames")
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property PictureDn() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "PictureDn")
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property PictureDnChange() As Threed.Constants_PictureDnChange
        Get
            Return Constants_PictureDnChange.ssNoChange
        End Get
        Set(ByVal value As Threed.Constants_PictureDnChange)
            VB6Errors.CheckSupportedValue(Me, value, Constants_PictureDnChange.ssNoChange, "PictureDnChange")
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property PictureDnFrames() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureDnFrames")
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property PictureFrame() As Short
        Get
            Return 1
        End Get
        Set(ByVal value As Short)
            VB6Errors.UnsupportedMember(Me, "PictureFrame")
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property PictureFrames() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            VB6Errors.CheckSupportedValue(Me, value, 0, "PictureFrames")
        End Set
    End Property

  ''' <summary>
  ''' PictureMaskColor and PictureMaskColorSource share the single MaskColor property. Setting
  ''' either one changes what both read.
  ''' </summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property PictureMaskColor() As System.Drawing.Color
        Get
            Return Me.MaskColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.MaskColor = value
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Shadows Property PictureMaskColorSource() As System.Drawing.Color
        Get
            Return Me.MaskColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.MaskColor = value
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property PictureUp() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "PictureUp")
        End Set
    End Property

  ''' <summary>
  ''' Maps onto UseMaskColor, which decides whether MaskColor pixels in Picture are drawn
  ''' transparent.
  ''' </summary>
  <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property PictureUseMask() As Boolean
        Get
            Return Me.UseMaskColor
        End Get
        Set(ByVal value As Boolean)
            Me.UseMaskColor = value
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property RoundedCorners() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, True, "RoundedCorners")
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property Shape() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            VB6Errors.CheckSupportedValue(Me, value, Nothing, "Shape")
        End Set
    End Property

  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
  <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
  Public Shadows Property ShapeSize() As Threed.Constants_ShapeSize
        Get
            Return Constants_ShapeSize.ssControlToShape
        End Get
        Set(ByVal value As Threed.Constants_ShapeSize)
            VB6Errors.CheckSupportedValue(Me, value, Constants_ShapeSize.ssControlToShape, "ShapeSize")
        End Set
    End Property

  ''' <summary>
  ''' Always reads as graphical and discards assignments. This keeps the style set in the
  ''' constructor, which the pressed-button look depends on.
  ''' </summary>
  <Browsable(False)> _
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Shadows Property Style() As VBRUN.ButtonConstants
        Get
            Return VBRUN.ButtonConstants.vbButtonGraphical
        End Get
        Set(ByVal value As VBRUN.ButtonConstants)
            'Do Nothing
        End Set
    End Property

    <Category("Misc"), DefaultValue(DirectCast(Nothing, String)), TypeConverter(GetType(StringConverter))> _
    Public Property TagVariant() As Object
        Get
            Return _TagVariant
        End Get
        Set(ByVal value As Object)
            _TagVariant = value
        End Set
    End Property

    ''' <summary>
    ''' Pressionado ou não
    ''' </summary>
    <Category("Appearance"), DefaultValue(False)> _
    Public Property Value() As Boolean
        Get
            ' Only vbChecked reads as True; any other base state reads as False. Assigning through
            ' this property therefore never produces a third state.
            Return MyBase.Value() = VBRUN.CheckBoxConstants.vbChecked
        End Get
        Set(ByVal value As Boolean)
            ' Each assignment that changes the base value leads into OnCheckedChanged. The group
            ' logic above depends on this, both for re-pressing a button and for releasing
            ' siblings.
            If value Then
                MyBase.Value = VBRUN.CheckBoxConstants.vbChecked
            Else
                MyBase.Value = VBRUN.CheckBoxConstants.vbUnchecked
            End If
        End Set
    End Property

    ''' <summary>
    ''' Windowless is fixed at False. Assignments are checked against False and never stored.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public Shadows Property Windowless() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            VB6Errors.CheckSupportedValue(Me, value, False, "Windowless")
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Hands the path to APIWrappers.PlayWaveFile unchanged. No check on an empty or Nothing path
    ''' is made here.
    ''' </summary>
    Public Shadows Sub PlaySoundFile(ByVal soundFile As String)
        APIWrappers.PlayWaveFile(soundFile)
    End Sub

#End Region

End Class
