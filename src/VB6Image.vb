Imports System.ComponentModel
Imports VBLibrary.Events

''' <summary>
''' A Visual Basic 6-compatible Image control. Like VB6Label it has no background of its own: its container's
''' background shows through it. With no picture and no border it has nothing to draw, so at run time it is hidden
''' and its container, through IVB6TransparentControl, hands it the mouse events that fall on it.
''' </summary>
<VB6Object("VB.Image", DefaultMember:="Picture"),
DefaultEvent("Click"),
ToolboxBitmap(GetType(System.Windows.Forms.PictureBox)),
ToolboxItem(True)>
Public Class VB6Image
    Inherits System.Windows.Forms.PictureBox
    Implements IVB6Control, IVB6TransparentControl

    Public Shadows Event Click As VB6EventHandler
    Public Shadows Event DblClick As VB6EventHandler
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler

    ''' <summary>The requested visibility; the base Visible also depends on IsTransparent.</summary>
    Private _visible As Boolean = True
    Private _stretch As Boolean
    Private _borderStyle As VB6BorderStyleConstants
    Private _appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    Private _mousePointer As VBRUN.MousePointerConstants
    Private _mouseIcon As Icon
    Private _isBackgroundControl As Boolean

    Public Sub New()
        MyBase.BackColor = Color.Transparent
    End Sub

    ''' <summary>
    ''' True if the screen point pt lies on this control.
    ''' </summary>
    Public Function ContainsPoint(ByVal pt As Point) As Boolean Implements IVB6TransparentControl.ContainsPoint
        ' The rectangle starts at the client origin and takes the outer Size, and the result is in
        ' screen coordinates, so pt must be a screen point. For example, with no border, the
        ' client origin at screen (100,50) and Size 32x32, (131,81) lies inside but (132,81) does
        ' not, because Contains excludes the right and bottom edges.
        Return RectangleToScreen(New Rectangle(Point.Empty, Size)).Contains(pt)
    End Function

    ''' <summary>
    ''' Converts a screen point to the control's client coordinates.
    ''' </summary>
    Public Function ToClientPoint(ByVal pt As Point) As Point Implements IVB6TransparentControl.ToClientPoint
        Return PointToClient(pt)
    End Function

    ''' <summary>
    ''' True when the control is wanted visible but has nothing to draw: no picture and no border.
    ''' </summary>
    Private Function IsTransparent() As Boolean Implements IVB6TransparentControl.IsTransparent
        ' Visible here is the shadowed property, which holds the requested value, not the base
        ' one. A control that is asked to be hidden therefore never counts as transparent.
        Return Visible AndAlso Picture Is Nothing AndAlso BorderStyle = VB6BorderStyleConstants.None
    End Function

    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        ' When top, width or height is omitted, it reaches VB6Utils.Move unchanged as
        ' Single.MinValue.
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

    ''' <summary>The Image takes no part in classic drag-and-drop (it is no IClassicDragDrop), so there is nothing to drag.</summary>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        ' Reading Handle creates the window handle if it does not exist yet, before the help is
        ' shown.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' The base handler runs first, so WinForms MouseClick subscribers see the click before the
        ' VB6 Click event is raised by name.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' NameOf(MouseDown) is just the string "MouseDown", the name of the shadowed VB6 event
        ' that the dispatcher receives.
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseDown))
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseMove))
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseUp))
    End Sub

    ' A BorderStyle of None removes the border; otherwise Appearance chooses a flat or a 3D one.
    Private Sub SetBorderStyle()
        ' This reads the VB6 BorderStyle, not the base one. Appearance is consulted only when a
        ' border is wanted.
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        ElseIf Appearance = VB6AppearanceConstants.Flat Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Else
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        End If
        ' Adding or removing the border changes what IsTransparent returns, so visibility has to
        ' be recomputed after every border change.
        SetControlVisibility()
    End Sub

    ' At run time a control with nothing to draw is hidden; its container then forwards its mouse events.
    Private Sub SetControlVisibility()
        ' In design mode the base Visible is left untouched, whatever the picture and border are.
        If VB6Utils.IsDesignMode Then Return
        ' For example, Visible True, Picture Nothing and BorderStyle None make IsTransparent True,
        ' so isVisible is False and the control is hidden.
        Dim isVisible As Boolean = Visible AndAlso Not IsTransparent()
        ' The base Visible is written only when the state reported by GetControlVisibilityState
        ' differs from the wanted one, so repeated calls with no change do nothing.
        If VB6Utils.GetControlVisibilityState(Me) <> isVisible Then
            MyBase.Visible = isVisible
            ' Container here is the shadowed property, which returns
            ' VB6Utils.GetControlContainer(Me). Its TransparentControls is cleared every time this
            ' control's base visibility flips.
            Dim c As IVB6ControlContainer = TryCast(Container, IVB6ControlContainer)
            If c IsNot Nothing Then c.TransparentControls = Nothing
        End If
    End Sub

    ' Without Stretch the control takes the size of its picture.
    Private Sub SizeToPicture()
        ' Setting ClientSize rather than Size keeps any border outside the picture, so with a
        ' border the outer Size is larger than the picture.
        If Not Stretch AndAlso Picture IsNot Nothing Then ClientSize = Picture.Size
    End Sub

    <Category("Appearance"), DefaultValue(VB6AppearanceConstants.ThreeD)>
    Public Property Appearance As VB6AppearanceConstants
        Get
            Return _appearance
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            _appearance = value
            ' When BorderStyle is None, changing Appearance has no visible effect, because
            ' SetBorderStyle removes the border anyway.
            SetBorderStyle()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(VB6BorderStyleConstants.None)>
    Public Shadows Property BorderStyle As VB6BorderStyleConstants
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As VB6BorderStyleConstants)
            ' Only None and FixedSingle are accepted; any other value reports
            ' InvalidPropertyValue.
            If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then VB6Errors.InvalidPropertyValue(Nothing)
            _borderStyle = value
            SetBorderStyle()
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Category("Help"), DefaultValue(0)>
    Public Property HelpContextID As Integer Implements IVB6Control.HelpContextID

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(DirectCast(Me, IVB6Component))
        End Get
    End Property

    <Category("Behavior"), DefaultValue(False),
    Description("True if this control is part of the background and is willing to forward mouse events to transparent controls above it.")>
    Public Property IsBackgroundControl As Boolean Implements IVB6TransparentControl.IsBackgroundControl
        Get
            Return _isBackgroundControl
        End Get
        Set(ByVal value As Boolean)
            ' The value is only stored. It triggers no repaint and no visibility recalculation.
            _isBackgroundControl = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    <Browsable(False), DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property MouseIcon As Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As Icon)
            ' SetMouseCursor needs both the pointer and the icon, so this setter passes the stored
            ' pointer with the new icon, and the MousePointer setter does the reverse.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    <Browsable(False), DefaultValue(VBRUN.MousePointerConstants.vbDefault)>
    Public Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            ' The cursor is applied before the field is updated, using the new pointer and the
            ' stored icon.
            _mousePointer = value
        End Set
    End Property

    Public Shadows Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Category("Appearance"), DefaultValue(GetType(Image), Nothing), Localizable(True), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property Picture As Image
        Get
            ' The picture lives only in the base Image; there is no separate field for it.
            Return MyBase.Image
        End Get
        Set(ByVal value As Image)
            MyBase.Image = value
            ' The resize runs before the visibility check. With Stretch off, the control snaps to
            ' the new picture's size.
            SizeToPicture()
            ' Setting the picture to Nothing while there is no border hides the control at run
            ' time.
            SetControlVisibility()
        End Set
    End Property

    ''' <summary>
    ''' True: the picture is scaled to the control's size. False: the control takes the picture's size.
    ''' </summary>
    <Category("Behavior"), DefaultValue(False)>
    Public Property Stretch As Boolean
        Get
            Return _stretch
        End Get
        Set(ByVal value As Boolean)
            _stretch = value
            ' In Normal mode the picture is drawn unscaled at the top-left corner. SizeToPicture
            ' then sizes the control to match it.
            SizeMode = If(value, PictureBoxSizeMode.StretchImage, PictureBoxSizeMode.Normal)
            ' Turning Stretch off resizes the control to the picture at once. Turning it on keeps
            ' the current size and scales the picture to it.
            SizeToPicture()
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    <Category("Appearance"), DefaultValue(True), Localizable(True)>
    Public Shadows Property Visible As Boolean
        Get
            ' This returns the requested value, so an image hidden only because it is transparent
            ' still reads True.
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
            ' Storing the request and then recomputing keeps the base Visible tied to both the
            ' request and the picture/border state.
            SetControlVisibility()
        End Set
    End Property

    <Category("Help"), DefaultValue(0)>
    Public Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

End Class
