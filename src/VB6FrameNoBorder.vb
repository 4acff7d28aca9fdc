Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports VBLibrary.Events

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
''' <summary>
''' Click is the default event and Caption the default member, in line with the VB6 frame mapping.
''' </summary>
<ToolboxItem(True), ToolboxBitmap(GetType(Panel)), DefaultEvent("Click")>
<VB6ObjectAttribute("VB.Frame****", DefaultPropertyValues:="BackColor=&H8000000F", DefaultMember:="Caption")>
Public Class VB6FrameNoBorder
    Inherits Panel
    Implements IVB6Control
    Implements IVB6ControlContainer
    Implements IClassicDragDrop

    ' These events use the specifc VB6-wrappers for handler types
    Public Shadows Event Click As VB6EventHandler
    Public Shadows Event DblClick As VB6EventHandler
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    ''' <summary>
    ''' These Shadows events hide the base mouse events only for code typed as this class.
    ''' Subscribers holding a Control reference still get the .NET events raised by the
    ''' MyBase.OnMouse calls.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    ' storage for library fields
    Private _DragIcon As Bitmap
    ''' <summary>
    ''' These IDs are passed to VB6Utils.ShowHelp in OnHelpRequested and to ShowWhatsThisHelp in
    ''' ShowWhatsThis.
    ''' </summary>
    Private _HelpContextID As Integer
    Private _WhatsThisHelpID As Integer

    ' storage for inherited properties that require action
    Private _appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    Private _borderStyle As VB6BorderStyleConstants
    Private _dragMode As VBRUN.DragModeConstants
    Private _mouseIcon As Icon
    Private _mousePointer As VBRUN.MousePointerConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _scaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbTwips
    Private _transparentControls As List(Of IVB6TransparentControl)


    Public Sub New()
        ' default control configuration
    End Sub


    ''' <summary>
    ''' Each call returns a new Graphics that has to be passed to ReleaseGraphics, which disposes
    ''' it.
    ''' </summary>
    Protected Function AllocateGraphics(Optional defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        ' this override allows VB6 drawing on this control to work
        AllocateGraphics = CreateGraphics()
    End Function


    ' handler to enable mouse move for automatic DD
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub


    ' handling of transparent controls
    Private Sub ControlAdded_Handler(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded, Me.ControlRemoved
        ' clear transparent list
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then
            ' This handler runs for both additions and removals. Only VB6Image or VB6Label
            ' children reset the stored list; adding or removing other control types leaves it
            ' unchanged.
            _transparentControls = Nothing
        End If
    End Sub


    Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub


    ''' <summary>
    ''' ScaleMode always reports twips, so this converts pixels to twips.
    ''' </summary>
    Friend Function FromPixelsX(x As Integer, Optional isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        Return ScaleX(x, VBRUN.ScaleModeConstants.vbPixels, ScaleMode)
    End Function


    Friend Function FromPixelsY(y As Integer, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return ScaleY(y, VBRUN.ScaleModeConstants.vbPixels, ScaleMode)
    End Function


    Public Overloads Sub Invalidate() Implements IVB6ControlContainer.Invalidate
        MyBase.Invalidate()
    End Sub


    ''' <summary>
    ''' Single.MinValue is the marker for an omitted top, width or height, so that value can never
    ''' be passed as a real coordinate or size.
    ''' </summary>
    Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue) Implements IVB6Control.Move
        ' VB6 custom move method
        VB6Utils.Move(Me, left, top, width, height)
    End Sub


    Public Shadows Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub


    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)

        ' handle OLE Drag-and-drop when mode set to vbOLEDropManual
        ProcessDragDrop(e)
    End Sub


    Protected Overrides Sub OnDragEnter(e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)

        ' handle OLE Drag-and-drop when mode set to vbOLEDropManual
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub


    ''' <summary>
    ''' DragLeave carries no drag data, so an empty DragEventArgs is created to report the vbLeave
    ''' state.
    ''' </summary>
    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)

        ' handle OLE Drag-and-drop when mode set to vbOLEDropManual
        ProcessDragOver(DirectCast(VB6Utils.CreateDragEventArgs(), DragEventArgs),
                        VBRUN.DragOverConstants.vbLeave)
    End Sub


    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)

        ' handle OLE Drag-and-drop when mode set to vbOLEDropManual
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub


    ''' <summary>
    ''' .NET HelpRequested subscribers are raised only when ShowHelp returns False; when the
    ''' VB6-style help is shown, the base call is skipped.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' handle the VB6-style what's this or general help requests
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then

            ' fallback to default handling (.NET-style help) if we haven't handled this here
            MyBase.OnHelpRequested(e)
        End If
    End Sub


    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)

        ' The base call comes first, so .NET MouseClick handlers run before the VB6 Click is
        ' raised.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub


    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)

        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub


    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' dispatch this event out to any transparent controls
        ' which may overlap this control, then (optionally) notify
        ' this control will the mouse event.  VB6-style transparency
        ' is implemented here
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub


    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)

        ' let transparent controls know when the mouse leaves this control
        ' for the first time - this is required so a transparent control can implement
        ' hover or other over/off effects on this control
        VB6Utils.NotifyMouseLeave(Me)
    End Sub


    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)

        ' dispatch this event out to any transparent controls
        ' which may overlap this control, then (optionally) notify
        ' this control will the mouse event.  VB6-style transparency
        ' is implemented here
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub


    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)

        ' dispatch this event out to any transparent controls
        ' which may overlap this control, then (optionally) notify
        ' this control will the mouse event.  VB6-style transparency
        ' is implemented here
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub


    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' AllocateGraphics always returns a new Graphics from CreateGraphics rather than
        ' e.Graphics, so it must be released right after the lightweight controls are drawn.
        ' Calling MyBase.OnPaint first lets Paint handlers run before VB6Utils draws over them.
        Dim gr As Graphics = AllocateGraphics(e.Graphics)
        VB6Utils.RefreshLightweightControls(Me, gr)
        Me.ReleaseGraphics(gr)
    End Sub


    ''' <summary>
    ''' Both conversions are Widening, so this control and VB6Variant convert implicitly in either
    ''' direction without CType.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal obj As VB6FrameNoBorder) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6FrameNoBorder)(obj)
    End Operator


    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6FrameNoBorder
        Return VB6Variant.ConvertToType(Of VB6FrameNoBorder)(var)
    End Operator


    Private Sub ProcessDragDrop(e As DragEventArgs)
        ' map to VB6-style OLE DragDrop
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub


    Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
        ' map to VB6-style OLE DragOver
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub


    Protected Sub ReleaseGraphics(gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        ' this override allows VB6 drawing on this control to work
        gr.Dispose()
    End Sub


    Private Function ScaleX(width As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        Return VB6Utils.ScaleX(Me.DesignMode, Me.ScaleMode, width, fromScale, toScale)
    End Function


    Private Function ScaleY(height As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        Return VB6Utils.ScaleY(Me.DesignMode, Me.ScaleMode, height, fromScale, toScale)
    End Function


    Private Sub SetBorderStyle()
        ' translate the BorderStyle/appearance to the native .NET borderstyle

        If BorderStyle = VB6BorderStyleConstants.None Then
            ' With no border, Appearance has no visible effect. It is still stored and applies
            ' once BorderStyle becomes FixedSingle.
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        Else
            ' handle 3-D and Normal BorderStyle
            If Me.Appearance = VB6AppearanceConstants.ThreeD Then
                ' MyBase is required here because BorderStyle in this class is the VB6 enum
                ' property. FixedSingle combined with ThreeD maps to Fixed3D, and with Flat it
                ' maps to FixedSingle.
                MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Else
                MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            End If
        End If
    End Sub


    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub


    ''' <summary>
    ''' CInt rounds half to even, so 7.5 pixels becomes 8 and 6.5 becomes 6. Results outside the
    ''' Integer range raise an OverflowException.
    ''' </summary>
    Friend Function ToPixelsX(x As Single, Optional isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        Return CInt(Me.ScaleX(x, ScaleMode, VBRUN.ScaleModeConstants.vbPixels))
    End Function


    Friend Function ToPixelsY(y As Single, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        Return CInt(Me.ScaleY(y, ScaleMode, VBRUN.ScaleModeConstants.vbPixels))
    End Function


    Public Sub ZOrder(Optional position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub


    <Category("Appearance"), DefaultValue(VB6AppearanceConstants.ThreeD), Localizable(True)>
    Public Property Appearance As VB6AppearanceConstants
        Set(ByVal value As VB6AppearanceConstants)
            If Not value = VB6AppearanceConstants.Flat AndAlso
               Not value = VB6AppearanceConstants.ThreeD Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            ' Assigning the current value skips SetBorderStyle, so the native border is only
            ' recalculated when Appearance actually changes.
            If Not _appearance = value Then
                _appearance = value

                ' native control has the appearance affect has on the BorderStyle
                ' combined into its BorderStyle
                SetBorderStyle()
            End If
        End Set
        Get
            Return _appearance
        End Get
    End Property


    <Category("Appearance"), DefaultValue(VB6BorderStyleConstants.None), Localizable(True)>
    Public Property BorderStyle As VB6BorderStyleConstants
        Set(ByVal value As VB6BorderStyleConstants)
            If value <> VB6BorderStyleConstants.FixedSingle AndAlso
                value <> VB6BorderStyleConstants.None Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            ' SetBorderStyle runs only on a real change, so until one of these two properties
            ' changes, the native border stays whatever Panel set.
            If _borderStyle <> value Then
                _borderStyle = value

                ' native control has the appearance affect has on the BorderStyle
                ' combined into its BorderStyle
                SetBorderStyle()
            End If
        End Set
        Get
            Return _borderStyle
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Caption As String
        ' the VB6 frame's text is native in this control
        Set(ByVal value As String)
            ' Caption is hidden from designer serialization, so only Text is persisted and the two
            ' can never disagree.
            Me.Text = value
        End Set
        Get
            Return Me.Text
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), System.Obsolete("A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção."), VB6AnnotationAttribute(WarningID:=VB6WarningID.ClipControls)>
    Public Shadows Property ClipControls As Boolean
        Set(ByVal value As Boolean)
            ' Assigning False is silently accepted, and the getter always reports False.
            If value Then VB6Errors.UnsupportedMember(Me, "A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção.")
            ' ignore set - but no warnings
        End Set
        Get
            ' always return false
            Return False
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Set(ByVal value As Object)
            ' Assigning Container moves the control through VB6Utils rather than through the
            ' native Parent.
            VB6Utils.ChangeContainer(Me, value)
        End Set
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
    End Property


    <DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        ' not yet used, supported
        Set(ByVal value As Bitmap)
            _DragIcon = value
        End Set
        Get
            Return _DragIcon
        End Get
    End Property


    ''' <summary>
    ''' This setter never writes _dragMode itself; the getter shows the new mode only if
    ''' VB6Utils.SetDragMode updates the field passed to it. Control_MouseMoveDD is the handler it
    ''' adds or removes.
    ''' </summary>
    <DefaultValue(VBRUN.DragModeConstants.vbManual)>
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Set(ByVal value As VBRUN.DragModeConstants)
            ' handle toggle or initialization of internal handler
            ' for automatic drag-and-drop of OLE (VB-drag/drop handled natively here)
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
        Get
            Return _dragMode
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontBold As Boolean
        ' VB6 properties implemented in terms of .NET
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
        Get
            Return Me.Font.Bold
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontItalic As Boolean
        ' VB6 properties implemented in terms of .NET
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
        Get
            Return Me.Font.Italic
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontName As String
        Set(ByVal value As String)
            ' VB6 properties implemented in terms of .NET
            If Not value = FontName Then
                ' The font is rebuilt only when the name differs, keeping the current size and
                ' style.
                Me.Font = New Font(value, Me.Font.Size, Me.Font.Style)
            End If
        End Set
        Get
            Return Me.Font.Name
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontSize As Single
        Set(ByVal value As Single)
            ' VB6 properties implemented in terms of .NET
            If Not value = FontSize Then
                ' Size is compared as a Single, and an equal size leaves the existing Font object
                ' in place.
                Me.Font = New Font(Me.Font.Name, value, Me.Font.Style)
            End If
        End Set
        Get
            Return Me.Font.Size
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontStrikethru As Boolean
        ' VB6 properties implemented in terms of .NET
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
        Get
            Return Me.Font.Strikeout
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontUnderline As Boolean
        ' VB6 properties implemented in terms of .NET
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
        Get
            Return Me.Font.Underline
        End Get
    End Property


    ''' <summary>
    ''' Shadowing applies only for this type. Code using a Control or Panel reference still reads
    ''' the base Integer pixel Height.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single Implements IVB6Control.Height
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
    End Property


    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Property HelpContextID As Integer Implements IVB6Control.HelpContextID
        ' not used or supported - stored for VB6 defaults and compatability
        Set(ByVal value As Integer)
            _HelpContextID = value
        End Set
        Get
            Return _HelpContextID
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            ' The handle is exposed as Integer, as VB6 code expects.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single Implements IVB6Control.Left
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
    End Property


    <Browsable(False)>
    <DefaultValue(GetType(Icon), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property MouseIcon As Icon
        Set(ByVal value As Icon)
            ' The cursor is set before the field is stored, so the new icon goes in as an argument
            ' and the current pointer comes from _mousePointer. If SetMouseCursor throws,
            ' _mouseIcon keeps its old value.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
        Get
            Return _mouseIcon
        End Get
    End Property


    <Browsable(False), DefaultValue(VBRUN.MousePointerConstants.vbDefault)>
    Public Property MousePointer As VBRUN.MousePointerConstants
        Set(value As VBRUN.MousePointerConstants)
            ' This mirrors MouseIcon: the new pointer is passed in directly and the stored icon is
            ' reused, so setting the two in either order gives the same cursor.
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
        Get
            Return _mousePointer
        End Get
    End Property


    Shadows Property Name As String Implements IVB6Control.Name
        ' implemented as native
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
        Get
            Return MyBase.Name
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject As Panel
        Get
            ' This returns the same object typed as Panel, giving access to the native pixel-based
            ' Left, Top, Width and Height hidden by the Single properties below.
            Return Me
        End Get
    End Property


    <Category("Behavior"), DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), Localizable(True)>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Set(ByVal value As VBRUN.OLEDropConstants)
            ' OLEDropMode automatic is the native .NET AllowDrop behavior
            _oleDropMode = value
            ' Manual and automatic modes both turn on AllowDrop, so OnDragEnter, OnDragOver and
            ' OnDragDrop fire for either. Only vbOLEDropNone turns it off.
            Me.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
        Get
            Return _oleDropMode
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property


    <Browsable(True), DefaultValue(False), Category("Appearance"), Localizable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Shadows Property RightToLeft As Boolean
        Set(ByVal value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
    End Property


    ''' <summary>
    ''' The getter is fixed, so every ScaleX, ScaleY, ToPixels and FromPixels call on this control
    ''' works in twips, whatever is assigned.
    ''' </summary>
    Private Property ScaleMode As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        ' we don't expose ScaleMode (as VB6 does not either) - we always assume it is twips
        Set(value As VBRUN.ScaleModeConstants)
            ' does nothing - ignored
        End Set
        Get
            Return VBRUN.ScaleModeConstants.vbTwips
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ToolTipText As String Implements IVB6Control.ToolTipText
        ' tooltips
        ' - either standard .NET tooltip or .NET-style tooltip with defined icon and/or title
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single Implements IVB6Control.Top
        Set(ByVal value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
        Get
            Return VB6Utils.GetTop(Me)
        End Get
    End Property


    Protected Friend Property TransparentControls As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
        Set(ByVal value As List(Of IVB6TransparentControl))
            _transparentControls = value
        End Set
        Get
            ' The stored list and the current child controls are both handed to VB6Utils, so any
            ' list set through the setter is still passed along with Me.Controls.
            Return VB6Utils.GetTransparentControls(_transparentControls, Me.Controls)
        End Get
    End Property


    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID
        ' not used or supported - stored for VB6 defaults and compatability
        Set(ByVal value As Integer)
            _WhatsThisHelpID = value
        End Set
        Get
            Return _WhatsThisHelpID
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single Implements IVB6Control.Width
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
    End Property

End Class
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
