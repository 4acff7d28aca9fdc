Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Reflection

Imports VBLibrary.Events


<DefaultEvent("Click")> _
<ToolboxItem(False)> _
<VB6Object("VB.UserControl", _
    IgnoreMembers:="AccessKeys|Alignable|CanGetFocus|ControlContainer|DataBindingBehavior|DataSourceBehavior|DefaultCancel|" & _
    "EditAtDesignTime|EventsFrozen|ForwardFocus|HitBehavior|Hyperlink|" & _
    "Negotiate|PropertyPages|ToolboxBitmap|Windowless", _
    InheritedMembers:="CausesValidation|Controls|Enabled|Font|Refresh|TabIndex|TabStop|Tag", _
    TranslateProperties:="Controls=Controls6,Size=Size6")> _
Partial Public Class VB6UserControl
    Implements IVB6Control, IVB6ControlContainer, IVB6ComponentContainer, IVB6HasChildControls, ISupportInitialize
    Implements IVB6UserControl
    Implements IClassicDragDrop
    Implements IVB6GraphicsSupport

    Public Sub New()
        MyBase.New()
        ' The base class must not lay out the Picture itself. DrawPicture and OnPaint place
        ' it.
        MyBase.BackgroundImageLayout = ImageLayout.None
        ' OnVisibleChanged and EndInit use _ambientProps without a null check, so it must
        ' exist from construction onward.
        _ambientProps = New VB6AmbientProperties(Me)
        ' While this flag is set, the BackColor setter skips Cls and the KeyPreview setter
        ' skips handler registration. The assignments in InitializeComponent therefore only
        ' store values.
        ObjectIsInitializing = True
        InitializeComponent()
        ObjectIsInitializing = False
    End Sub

#Region "Events"

    ''' <summary>
    ''' The AccessKeyPress event occurs when the user has pressed an
    ''' access key on the keyboard.
    ''' </summary>
    <Obsolete("O evento AccessKeyPress não é suportado.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AccessKeyPress)> _
    Protected Event AccessKeyPress As VB6KeyPressEventHandler

    ''' <summary>
    ''' The AmbientChanged event occurs when an ambient property of the
    ''' container changes
    ''' </summary>
    Protected Event AmbientChanged As VB6ByrefStringEventHandler

    ''' <summary>
    ''' The AsyncReadComplete event signals that an asynchronous read is
    ''' complete
    ''' </summary>
    <Obsolete("O evento AsyncReadComplete não é completamente suportado. Este evento dispara imediatamente após invocar o método AsyncRead.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AsyncReadComplete)> _
    Protected Event AsyncReadComplete As VB6AsyncPropertyEventHandler

    ''' <summary>
    ''' The AsyncReadProgress event occurs during an asynchronous read of a property
    ''' </summary>
    <Obsolete("O evento AsyncReadProgress não é suportado.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AsyncReadProgress)> _
    Protected Event AsyncReadProgress As VB6AsyncPropertyEventHandler

    ''' <summary>
    ''' The Click event occurs when the user presses and then releases a mouse
    ''' button over an object
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler

    ''' <summary>
    ''' The DblClick event occurs when the user presses and releases
    ''' a mouse button twice over an object
    ''' </summary>
    Public Event DblClick As VB6EventHandler

    ''' <summary>
    ''' The DragDrop event occurs when a drag-and-drop operation is completed.
    ''' </summary>
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

    ''' <summary>
    ''' The DragOver event occurs when a drag-and-drop operation is in
    ''' progress.
    ''' </summary>
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    ''' <summary>
    ''' The EnterFocus event occurs just before the control receives the focus. 
    ''' </summary>
    Protected Event EnterFocus As VB6EventHandler

    ''' <summary>
    ''' The ExitFocus event occurs just before a control loses the focus. 
    ''' </summary>
    Protected Event ExitFocus As VB6EventHandler

    ''' <summary>
    ''' The GotFocus event occurs when an object receives the focus. 
    ''' </summary>
    Public Shadows Event GotFocus As VB6EventHandler

    ''' <summary>
    ''' The Hide event occurs when the Visible property changes from true to false.
    ''' </summary>
    Protected Shadows Event Hide As VB6EventHandler

    ''' <summary>
    ''' The HitTest event occurs when the container is determining
    ''' if the control is visible at coordinates specified
    ''' </summary>
    <Obsolete("O evento HitTest não é suportado.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_HitTest)> _
    Protected Event HitTest As VB6HitTestEventHandler

    ''' <summary>
    ''' The KeyDown event occurs when the user presses a key while an object is focused.
    ''' </summary>
    Public Shadows Event KeyDown As VB6KeyEventHandler

    ''' <summary>
    ''' The KeyPress event occurs when the user presses and then releases an
    ''' ANSI key
    ''' </summary>
    Public Shadows Event KeyPress As VB6KeyPressEventHandler

    ''' <summary>
    ''' The KeyUp event occurs when the user releases a key while an object has
    ''' the focus
    ''' </summary>
    Public Shadows Event KeyUp As VB6KeyEventHandler

    ''' <summary>
    ''' The LostFocus event occurs when an object loses the focus
    ''' </summary>
    Public Shadows Event LostFocus As VB6EventHandler

    ''' <summary>
    ''' The MouseDown event occurs when the user presses a mouse button
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler

    ''' <summary>
    ''' The MouseMove event occurs when the user moves the mouse
    ''' </summary>
    Public Shadows Event MouseMove As VB6MouseEventHandler

    ''' <summary>
    ''' The MouseUp event occurs when the user releases a mouse button
    ''' </summary>
    Public Shadows Event MouseUp As VB6MouseEventHandler

    ''' <summary>
    ''' The OLECompleteDrag event completes an OLE drag/drop operation.
    ''' </summary>
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    ''' <summary>
    ''' The OLEDragDrop event occurs when a source object is dragged over a form
    ''' or control and the user releases the mouse button
    ''' </summary>
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    ''' <summary>
    ''' The OLEDragOver event occurs when an OLE drag/drop operation is in
    ''' progress
    ''' </summary>
    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    ''' <summary>
    ''' The OLEGiveFeedback event occurs when an OLE drag/drop operation is in
    ''' progress, and it enables the source component to provide visual feedback
    ''' </summary>
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    ''' <summary>
    ''' The OLESetData event occurs on the source of an OLE drag/drop operation
    ''' when the target requests data
    ''' </summary>
    Public Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' The OLEStartDrag event occurs on the source of an OLE drag/drop
    ''' operation when the operation starts
    ''' </summary>
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    ''' <summary>
    ''' The Paint event occurs when part or all of a form or control must be redrawn.
    ''' </summary>
    Public Shadows Event Paint As VB6EventHandler

    ''' <summary>
    ''' The Resize event occurs when a form or control is first displayed or the
    ''' control changes in size.
    ''' </summary>
    Public Shadows Event Resize As VB6EventHandler

    ''' <summary>
    ''' The Show event occurs when the Visible property changes from False to True.
    ''' </summary>
    Protected Shadows Event Show As VB6EventHandler

    ''' <summary>
    ''' The Validate event occurs when a control loses the focus and
    ''' CausesValidation property is set to True.
    ''' </summary>
    Public Shadows Event Validate As VB6CancelEventHandler

#End Region

#Region "Instance Variables"

    Private _AccessKeys As String = ""
    Private _AutoRedraw As Boolean
    ''' <summary>
    ''' A factor of 1 means no scaling until ScaleControl records one.
    ''' </summary>
    Private _AutoScaleFactorHeight As Single = 1
    Private _AutoScaleFactorWidth As Single = 1
    Private _CurrentX As Single
    Private _CurrentY As Single
    Private _DesignTimeResize As Boolean
    Private _DragIcon As Bitmap
    Private _DrawMode As VBRUN.DrawModeConstants = VBRUN.DrawModeConstants.vbCopyPen
    Private _DrawStyle As VBRUN.DrawStyleConstants
    Private _FillColor As Color = Color.Black
    Private _FillStyle As VBRUN.FillStyleConstants = VBRUN.FillStyleConstants.vbFSTransparent
    Private _HelpContextID As Integer
    Private _InvisibleAtRuntime As Boolean
    Private _ObjectIsInitializing As Boolean
    Private _WhatsThisHelpID As Integer

    Protected AltKeyHasBeenProcessed As Boolean
    Protected AutoRedrawContext As BufferedGraphicsContext, AutoRedrawGraphics As BufferedGraphics,
        AutoRedrawRect As Rectangle
    ''' <summary>
    ''' Used by WndProc to drop messages between an Alt-triggered WM_UPDATEUISTATE and
    ''' WM_ERASEBKGND or its deadline.
    ''' </summary>
    Protected IgnoreNextPaintEvent As Boolean, IgnoreUntilThisMsg As Integer, IgnoreUntilThisMsgTimeOut As Date

#End Region

#Region "Private Variables"

    ' ambient properties
    Private WithEvents _ambientProps As VB6AmbientProperties

    ' collections to track things that change
    Private ReadOnly _changedMembers As New StringDictionary(Of Boolean)
    Private ReadOnly _changedProperties As New StringDictionary(Of Boolean)

    ' collection of bound controls, used to quickly access the list
    Private ReadOnly _boundControls As New List(Of IVB6BoundControl)

    ' The NET Components collection
    Private ReadOnly _components6 As New List(Of Component)

    ' The list of controls with keyboard events registered
    Private ReadOnly _registeredControls As New List(Of Control)

    ' The actual AcceptButton
    Private _acceptButton As IButtonControl

    ' Used to generate accessible names
    Private _accessibleNameIndex As Integer

    Private _appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    ''' <summary>
    ''' Kept in line with ShouldSerializeBackColor, which treats ButtonFace as the default.
    ''' </summary>
    Private _backColor As Color = SystemColors.ButtonFace
    Private _backgroundImageLayout As ImageLayout = ImageLayout.None
    Private _backStyle As VB6BackStyleConstants = VB6BackStyleConstants.Opaque
    Private _borderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
    Private _cancelButton As IButtonControl
    Private _doubleBufferContext As BufferedGraphicsContext
    Private _doubleBufferGraphics As BufferedGraphics
    Private _doubleBufferRect As Rectangle

    ' the VB6-specific DragMode property.
    Private _dragMode As VBRUN.DragModeConstants

    ' the control's DrawWidth (1 pixel by default)
    Private _drawWidth As Short = 1

    ''' <summary>
    ''' Starts as the base ForeColor at construction; after that, ForeColor reads only this
    ''' field.
    ''' </summary>
    Private _foreColor As Color = MyBase.ForeColor

    ' Ensure a given control is disposed only once
    Private _hasBeenDisposed As Boolean

    ' Used by hDC method
    Private _hDC As Integer

    ' We must keep a reference to the Graphics object that provided the hDC
    Private _hDCGraphics As Graphics

    ' Used to suppress multiple calls to Invalidate/Refresh method. Used when 
    ' double buffering is in use, and by the Paint method.
    Private _ignoreInvalidate As Boolean

    Private _initializeEventHasBeenFired As Boolean

    ' The KeyPreview property.
    Private _keyPreview As Boolean

    ' The lightweight controls (VB6Labels and VB6Images) drawn by this container
    Private _lightweightControls As List(Of VB6LightweightControl)

    ' the MouseIcon property
    Private _mouseIcon As Icon

    ' the MousePointer property
    Private _mousePointer As VBRUN.MousePointerConstants

    ' Whether the control can be the target of an OLE drag-drop
    Private _oleDropMode As VBRUN.OLEDropConstants

    ' True if a Paint event was fired while setting the Picture property 
    Private _paintEventFired As Boolean

    Private _printFont As System.Drawing.Font

    ' The X and Y scaling ratio 
    Private _ratioX As Single = SupportMethods.TwipsPerPixelX()
    ''' <summary>
    ''' The ratios start as twips per pixel to match the default vbTwips ScaleMode.
    ''' </summary>
    Private _ratioY As Single = SupportMethods.TwipsPerPixelY()

    ''' <summary>
    ''' Saved user-scale sizes, reapplied by OnResize while the control is initializing.
    ''' </summary>
    Private _saveScaleHeight, _saveScaleWidth As Single

    ' control's scale coordinates
    Private _scaleLeft, _scaleTop As Single
    Private _scaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbTwips

    ' List of transparent controls (VB6Image or VB6Label)
    Private _transparentControls As List(Of IVB6TransparentControl)

    ''' <summary>
    ''' True only while a Paint handler runs on a DoubleBuffered control.
    ''' </summary>
    Private _useDoubleBufferGraphics As Boolean

    ' The last visibility state for which Show/Hide events were raised
    Private _visible As Boolean

#End Region

#Region "Methods"

    ''' <summary>
    ''' Call this from derived class to allocate a Graphics object ready to perform
    ''' drawing chores
    ''' </summary>
    ''' <param name="defaultGraphics">If the control
    ''' isn't AutoRedraw, this is the Graphics object.</param>
    Protected Function AllocateGraphics(Optional ByVal defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        Dim gr As Graphics
        ' Design mode never uses the AutoRedraw buffer. Drawing there goes to defaultGraphics,
        ' the double buffer, or a new Graphics.
        If Not VB6Utils.IsDesignMode AndAlso AutoRedraw Then
            ' Return the Graphics in AutoRedrawGraphics (create it if necessary)
            If AutoRedrawContext Is Nothing Then AutoRedrawContext = New BufferedGraphicsContext
            ' The buffer is created on first use, sized to the control minus its borders at
            ' that moment. OnResize later grows it but never shrinks it.
            If AutoRedrawGraphics Is Nothing Then
                ' Make the control's border transparent
                Dim borderSize As Size = VB6Utils.GetBorderSize(Me)
                AutoRedrawRect = New Rectangle(0, 0, MyBase.Width - borderSize.Width, MyBase.Height - borderSize.Height)
                AutoRedrawGraphics = AutoRedrawContext.Allocate(CreateGraphics(), AutoRedrawRect)
                ' A new buffer starts with the back color and the Picture at the top-left, so
                ' later drawing lands on the same background the screen shows.
                AutoRedrawGraphics.Graphics.Clear(MyBase.BackColor)
                If Not Picture Is Nothing Then AutoRedrawGraphics.Graphics.DrawImage(Picture, 0, 0)
            End If
            ' This Graphics belongs to the shared buffer. In this mode ReleaseGraphics only
            ' invalidates, and callers must not dispose it.
            gr = AutoRedrawGraphics.Graphics
        Else
            ' Every call must be paired with ReleaseGraphics. In the last branch a new
            ' Graphics is created, and ReleaseGraphics disposes it.
            If Not defaultGraphics Is Nothing Then
                ' Return a Graphics object related to the control itself
                gr = defaultGraphics
            ElseIf _useDoubleBufferGraphics Then
                ' Return the back surface of the double-buffer
                gr = GetDoubleBufferGraphics()
            Else
                ' Create a new graphics obj for the control
                gr = CreateGraphics()
            End If
        End If

        ' return the graphics object that was either retrieved or created
        Return gr
    End Function

    Private Sub AmbientProps_AmbientChanged(ByRef propertyName As String) Handles _ambientProps.AmbientChanged
        SetEventSourceType()
        ' Fire the AmbientChanged event
        VB6ByrefStringEventDispatcher.Raise(Me, "AmbientChanged", propertyName)
    End Sub

    ''' <summary>
    ''' The AsyncRead method reads the entire contents of a property or file.
    ''' </summary>
    ''' <param name="Target">The file to be read. </param>
    ''' <param name="AsyncType">The kind of data to be retrieved (0 = picture).</param>
    ''' <param name="PropertyName">The name to assign to the retrieved data.</param>
    ''' <param name="AsyncReadOptions">Ignored.</param>
    ''' <remarks>This method always reads the data synchronously and then raises
    ''' the AsyncReadComplete event</remarks>
    <Obsolete("O método AsyncRead não é completamente suportado e sempre lê a propriedade de forma síncrona.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AsyncRead)> _
    Protected Sub AsyncRead(ByVal Target As String, ByVal AsyncType As Integer, _
            Optional ByVal PropertyName As String = Nothing, _
            Optional ByVal AsyncReadOptions As Object = Nothing)
        Dim value As Object = Nothing
        ' Any failure to read is swallowed: value stays Nothing, and AsyncReadComplete is
        ' still raised.
        Try
            ' read either a picture or a bytes array
            If AsyncType = 0 Then
                ' AsyncType 0 loads an Image, and any other value reads raw bytes.
                ' Image.FromFile keeps the file open for as long as the image exists.
                value = System.Drawing.Image.FromFile(Target)
            Else
                value = System.IO.File.ReadAllBytes(Target)
            End If
        Catch
        End Try

        Dim asyncProp As New VB6AsyncProperty(Target, CType(AsyncType, VBRUN.AsyncTypeConstants), PropertyName, value)

        ' fire the AsyncReadComplete event
        SetEventSourceType()
        VB6AsyncPropertyEventDispatcher.Raise(Me, "AsyncReadComplete", asyncProp)
    End Sub

    ''' <summary>
    ''' Marks the beginning of the initialization phase
    ''' </summary>
    Protected Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
        ObjectIsInitializing = True
    End Sub

    ''' <summary>
    ''' The CancelAsyncRead method cancels an asynchronous read operation.
    ''' </summary>
    ''' <remarks>This method isn't supported and does nothing</remarks>
    <Obsolete("O método CancelAsyncRead não é suportado e não faz nada.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_CancelAsyncRead)> _
    Protected Sub CancelAsyncRead(Optional ByVal propertyName As String = Nothing)
    End Sub

    ''' <summary>
    ''' Returns True if it's possible to change a property
    ''' </summary>
    ''' <remarks>Always returns True</remarks>
    Protected Function CanPropertyChange(ByVal propertyName As String) As Boolean
        Return True
    End Function

    ' Raise an error if trying to manipulate Visible property in a non-visible UC
    Private Sub CheckVisibleIsSupported()
        ' Both Visible accessors call this, so even reading Visible fails on an
        ' InvisibleAtRuntime control.
        If InvisibleAtRuntime Then
            VB6Errors.UnsupportedMember(Me, "The Visible property isn't supported for this control")
        End If
    End Sub

    ''' <summary>
    ''' The Circle method draws a circle, ellipse, arc, or a filled 
    ''' version of one of these.
    ''' </summary>
    ''' <param name="options">One or more <see cref="VBRUN.GraphicsOptions"/> enumeration values</param>
    ''' <param name="x">The x-coordinate of the center, in the current scale.</param>
    ''' <param name="y">The y-coordinate of the center, in the current scale.</param>
    ''' <param name="radius">The radius, in the current scale.</param>
    ''' <param name="color">The color of the outline. If omitted, the <see cref="ForeColor"/>
    ''' property setting is used.</param>
    ''' <param name="arcStart">The starting angle for an arc or sector, in radians.</param>
    ''' <param name="arcEnd">The ending angle for an arc or sector, in radians.</param>
    ''' <param name="aspect">The aspect ratio of the circle to be drawn.</param>
    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Circle(ByVal options As VBRUN.GraphicsOptions, ByVal x As Single, ByVal y As Single, ByVal radius As Single, Optional ByVal color As Object = Nothing, Optional ByVal arcStart As Double = 0, Optional ByVal arcEnd As Double = 2 * Math.PI, Optional ByVal aspect As Single = 1) Implements IVB6GraphicsSupport.Circle
        ' get default color if necessary
        If color Is Nothing Then color = ForeColor

        ' With Step, the center is an offset from the current position. CurrentX 100 and x 20
        ' put the center at 120.
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            ' coordinates aren't absolute
            x += CurrentX
            y += CurrentY
        End If

        ' srcXRadius is the x-radius of the ellipse
        Dim srcXRadius As Single = radius
        ' srcYRadius is the y-radius of the ellipse
        Dim srcYRadius As Single = radius
        ' aspect lets to draw ellipses
        If aspect < 1 Then srcYRadius *= aspect Else If aspect > 1 Then srcXRadius /= aspect

        ' Calculate the bounding box
        Dim xLeft As Single = x - srcXRadius
        ' Aspect shrinks one radius and keeps the other. Radius 100 with aspect 0.5 gives an
        ' x-radius of 100 and a y-radius of 50; aspect 2 gives an x-radius of 50 and a
        ' y-radius of 100. The box spans the center plus and minus each radius, in scale
        ' units.
        Dim yTop As Single = y - srcYRadius
        Dim xRight As Single = x + srcXRadius
        Dim yBottom As Single = y + srcYRadius

        ' Convert bounding box and center to pixel coordinates
        Dim centerPoint As System.Drawing.Point = ScaleCoordsToPixels(x, y)
        ' Each corner is converted separately. With a negative ScaleWidth or ScaleHeight, the
        ' "top-left" corner can land right of or below the other corner.
        Dim topLeftPoint As System.Drawing.Point = ScaleCoordsToPixels(xLeft, yTop)
        Dim bottomRightPoint As System.Drawing.Point = ScaleCoordsToPixels(xRight, yBottom)

        ' Min and Abs normalize the box for flipped axes. Width and height are at least 1
        ' pixel, so a zero or tiny radius still yields a valid rectangle.
        Dim rectLeft As Integer = Math.Min(topLeftPoint.X, bottomRightPoint.X)
        Dim rectTop As Integer = Math.Min(topLeftPoint.Y, bottomRightPoint.Y)
        Dim rectWidth As Integer = Math.Max(Math.Abs(bottomRightPoint.X - topLeftPoint.X), 1)
        Dim rectHeight As Integer = Math.Max(Math.Abs(bottomRightPoint.Y - topLeftPoint.Y), 1)
        Dim rect As New Rectangle(rectLeft, rectTop, rectWidth, rectHeight)

        ' make sure that rect is a perfect square if aspect = 1
        If aspect = 1 AndAlso rect.Width <> rect.Height Then
            ' Aspect 1 means a circle on screen, but unequal X and Y ratios (a vbUser scale,
            ' for instance) give a box that isn't square. The width is kept and the box is
            ' re-centered vertically: a 100x120 box moves down 10 pixels and becomes 100x100.
            rect = New Rectangle(rect.X, rect.Y + (rect.Height - rect.Width) \ 2, rect.Width, rect.Width)
        End If

        ' grab the graphic object to draw on
        Dim gr As Graphics = AllocateGraphics()

        ' Only the untouched defaults, 0 and 2π, select a closed ellipse. Any other pair goes
        ' through the arc path, including a start of 0 with a different end.
        If arcStart = 0 AndAlso arcEnd = 2 * Math.PI Then
            ' Draw a closed curve
            If FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                ' use FillStyle property to set pattern
                Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    ' The fill is drawn before the outline, so the border stays on top.
                    gr.FillEllipse(br, rect)
                End Using
            End If
            ' the Circle method uses the current pen
            Using pen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, DrawMode, FillColor, FillStyle, Drawing2D.LineCap.Flat)
                gr.DrawEllipse(pen, rect)
            End Using
        Else
            ' arcStart or arcEnd can be negative if you want to connect the start/end of the arc
            ' to the center of the circle
            Dim connectArcStart As Boolean = (arcStart < 0)
            ' A negative angle asks for a radius line from the center to that end of the arc.
            ' An angle of exactly 0 can't ask for one, because -0 is not less than 0.
            Dim connectArcEnd As Boolean = (arcEnd < 0)
            ' neutralize the convention of using negative numbers
            arcStart = (2 * Math.PI) - Math.Abs(arcStart)
            ' VB6 angles run counter-clockwise from the positive x axis, while GDI+ angles run
            ' clockwise with y pointing down. Each angle a is therefore mirrored to 2π - |a|:
            ' 0 becomes 2π, and π/2 becomes 3π/2.
            arcEnd = (2 * Math.PI) - Math.Abs(arcEnd)
            ' After mirroring, a clockwise arc from arcEnd to arcStart covers the same screen
            ' points as the VB6 counter-clockwise arc from arcStart to arcEnd. Example:
            ' arcStart π/2 and arcEnd π become 3π/2 and π, giving a sweep of π/2, drawn from
            ' 180° through 90° to 270°.
            Dim sweepAngle As Double = arcStart - arcEnd
            ' A negative sweep wraps around once. Example: arcStart π/2 and arcEnd 0 become
            ' 3π/2 and 2π, so the sweep of -π/2 turns into 3π/2 and the arc runs 270°
            ' clockwise from the positive x axis.
            If sweepAngle < 0 Then sweepAngle += (2 * Math.PI)

            ' A pie is filled only when both radius lines are drawn. With just one negative
            ' angle the shape is open and is only outlined.
            If connectArcStart AndAlso connectArcEnd AndAlso FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                ' draw the pie slice only if both arcStart and arcEnd are negative
                Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    ' GDI+ takes degrees here. Drawing starts at the mirrored arcEnd because
                    ' the sweep runs clockwise from there.
                    gr.FillPie(br, rect, Functions.ToDegrees(arcEnd), Functions.ToDegrees(sweepAngle))
                End Using
            End If

            ' the Circle method uses the current pen
            Using pen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, DrawMode, FillColor, FillStyle, Drawing2D.LineCap.Flat)
                gr.DrawArc(pen, rect, Functions.ToDegrees(arcEnd), Functions.ToDegrees(sweepAngle))
                ' EvalLineEndPoint receives the already mirrored angle, so each radius line
                ' meets the arc at the end GDI+ drew.
                If connectArcStart Then gr.DrawLine(pen, centerPoint, EvalLineEndPoint(x, y, radius, aspect, arcStart))
                If connectArcEnd Then gr.DrawLine(pen, centerPoint, EvalLineEndPoint(x, y, radius, aspect, arcEnd))
            End Using
        End If

        ' release the graphic object
        ReleaseGraphics(gr)

        ' save current position
        CurrentX = x
        ' CurrentX and CurrentY end at the center (after Step was applied), not on the
        ' outline.
        CurrentY = y
    End Sub

    ' Clear the control's surface and optionally its saved graphics
    Private Sub ClearGraphics(ByVal preserveSavedGraphics As Boolean)
        ' Redraw is switched off while the surface is cleared and refilled, so intermediate
        ' states don't reach the screen. It is switched back on before RefreshMe.
        SetRedrawFlag(False)

        ' fill the control with its backcolor, taking into account the DisplayRectangle
        Dim gr As Graphics
        If _useDoubleBufferGraphics Then gr = GetDoubleBufferGraphics() Else gr = CreateGraphics()
        VB6Utils.ClearGraphics(gr, BackColor, DisplayRectangle)

        ' reset Graphics and Picture
        If Not AutoRedrawGraphics Is Nothing Then
            ' Cls passes Not AutoRedraw. With AutoRedraw False only the screen is cleared, and
            ' content drawn earlier into the buffer is shown again. With AutoRedraw True the
            ' buffer itself is wiped.
            If preserveSavedGraphics Then
                RenderAutoRedrawGraphics(gr)
            Else
                AutoRedrawGraphics.Graphics.Clear(BackColor)
                RenderPicture()
            End If
        Else
            RenderPicture()
        End If

        ' refresh any VB6Image or VB6Label controls in the container
        VB6Utils.RefreshLightweightControls(Me, gr)

        ' The double-buffer Graphics is shared, so it is not disposed; the picture is drawn
        ' into it instead.
        If Not _useDoubleBufferGraphics Then gr.Dispose() Else DrawPicture(gr)
        SetRedrawFlag(True)
        RefreshMe()
    End Sub

    ''' <summary>
    ''' The Cls method clears graphics and text generated at run time
    ''' </summary>
    Public Sub Cls()
        ClearGraphics(Not AutoRedraw)
        ' reset the current position to its default
        CurrentX = ScaleLeft
        CurrentY = ScaleTop
    End Sub

    ' this is responsible for raising the DragDrop event for child controls
    Protected Sub Control_DragDrop(ByRef Source As Control, ByRef X As Single, ByRef Y As Single)
        Dim mouseX, mouseY As Single
        ' get the mouse coordinates
        VB6Utils.GetMouseInfo(Me, Nothing, Nothing, mouseX, mouseY, ScaleMode)
        VB6DragDropEventDispatcher.Raise(Me, "DragDrop", Source, mouseX, mouseY)
    End Sub

    ' this is responsible for raising the DragOver event for child controls
    Protected Sub Control_DragOver(ByRef Source As Control, ByRef X As Single, ByRef Y As Single, ByRef State As Short)
        Dim mouseX, mouseY As Single
        ' get the mouse coordinates
        VB6Utils.GetMouseInfo(Me, Nothing, Nothing, mouseX, mouseY, ScaleMode)
        VB6DragOverEventDispatcher.Raise(Me, "DragOver", Source, mouseX, mouseY, State)
    End Sub

    ' this is responsible for the container's Invalidate method.
    Private Sub Control_Invalidate() Implements IVB6ControlContainer.Invalidate
        InvalidateMe()
    End Sub

    ' forward a child control's KeyDown event if KeyPreview is on
    Private Sub Control_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' The child's KeyEventArgs instance goes to this control's OnKeyDown, so the
        ' UserControl's KeyDown sees the same object.
        If KeyPreview Then OnKeyDown(e)
    End Sub

    ' forward a child control's KeyPress event if KeyPreview is on
    Private Sub Control_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If KeyPreview Then OnKeyPress(e)
    End Sub

    ' forward a child control's KeyUp event if KeyPreview is on
    Private Sub Control_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If KeyPreview Then OnKeyUp(e)
    End Sub

    ' this is responsible to help the DragMode Automatic functionality
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim ctrl As Control = TryCast(sender, Control)

        If Not ctrl Is Nothing AndAlso Not ctrl Is Me Then
            ' create a new MouseEventArgs object with coordinates
            ' relative to the UserControl
            e = New MouseEventArgs(e.Button, e.Clicks, e.X + ctrl.Left, e.Y + ctrl.Top, e.Delta)
        End If
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ' reset the list of transparent controls when one is added or removed
    Private Sub ControlAdded_Handler(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) _
            Handles Me.ControlAdded, Me.ControlRemoved
        ' Only adding or removing a VB6Image or VB6Label resets the cached list; other
        ' controls leave it as it is.
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then
            ' must reset the collection
            _transparentControls = Nothing
        End If
    End Sub

    Protected Sub DataMemberChanged(ByVal dataMember As String)
        ' remember that the data member changed
        If Not String.IsNullOrEmpty(dataMember) Then _changedMembers(dataMember) = True

        ' Empty names are not recorded, but the data source class is still asked for the
        ' member, with Nothing as the second argument.
        Dim obj As IVB6DataSourceClass = TryCast(Me, IVB6DataSourceClass)
        If Not obj Is Nothing Then obj.GetDataMember(dataMember, Nothing)
    End Sub

    ''' <summary>
    ''' The Drag method begins or cancels a drag operation
    ''' </summary>
    ''' <param name="action">Determines whether the drag operation is started, 
    ''' completed, or canceled.</param>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ' Draw the control's picture on a Graphics object.
    Private Sub DrawPicture(ByVal gr As Graphics)
        If Picture IsNot Nothing Then
            ' draw the picture as indicated by the BackgroundImageLayout property
            Select Case BackgroundImageLayout
                Case ImageLayout.None
                    gr.DrawImage(Picture, 0, 0, Picture.Width, Picture.Height)
                ' Tiling uses ImageAttributes with WrapMode.Tile, so the repeats are clipped
                ' to DisplayRectangle.
                Case ImageLayout.Tile
                    ' We handle this case ourselves because we must take into account DisplayRectangle
                    Using ia As New ImageAttributes
                        ia.SetWrapMode(System.Drawing.Drawing2D.WrapMode.Tile)
                        gr.DrawImage(Picture, DisplayRectangle, 0, 0, DisplayRectangle.Width, _
                            DisplayRectangle.Height, GraphicsUnit.Pixel, ia)
                    End Using
                ' When the picture is larger than DisplayRectangle, the offsets are negative
                ' and it is cropped evenly on both sides. A 300-pixel picture in 200 pixels
                ' starts at -50.
                Case ImageLayout.Center
                    ' center the image in the middle of the free area
                    Dim imageLeft As Integer = (DisplayRectangle.Width - Picture.Width) \ 2
                    Dim imageTop As Integer = (DisplayRectangle.Height - Picture.Height) \ 2
                    gr.DrawImage(Picture, imageLeft, imageTop, Picture.Width, Picture.Height)
                Case ImageLayout.Stretch
                    ' stretch the image to fill the visible area.
                    gr.DrawImage(Picture, 0, 0, DisplayRectangle.Width, DisplayRectangle.Height)
                ' The image is fitted by height first, falling back to width, with \
                ' truncating. A 200x100 picture in 300x300 would be 600 wide, so it becomes
                ' 300x150 at (0, 75).
                Case ImageLayout.Zoom
                    ' stretch the image while keeping its aspect ratio
                    Dim imageWidth As Integer = Picture.Width * DisplayRectangle.Height \ Picture.Height
                    Dim imageHeight As Integer = DisplayRectangle.Height
                    If imageWidth > DisplayRectangle.Width Then
                        imageWidth = DisplayRectangle.Width
                        imageHeight = Picture.Height * DisplayRectangle.Width \ Picture.Width
                    End If
                    Dim imageLeft As Integer = (DisplayRectangle.Width - imageWidth) \ 2
                    Dim imageTop As Integer = (DisplayRectangle.Height - imageHeight) \ 2
                    gr.DrawImage(Picture, imageLeft, imageTop, imageWidth, imageHeight)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Enable automatic drag drop over and drag drop at controls within the user control.
    ''' </summary>
    ''' <param name="enable">Enable drag drop over and drag drop events at controls within 
    ''' the user control if true, disable if false.</param>
    Public Sub EnableControlDragDropOver(Optional ByVal enable As Boolean = True)
        For Each ctrl As Object In Controls6
            ' make sure an IVB6Control is involved
            If TypeOf ctrl Is IVB6Control Then
                ' get the Event objects for the DragDrop and DragOver events
                Dim dendEvent As EventInfo = ctrl.GetType().GetEvent("DragDrop")
                Dim doendEvent As EventInfo = ctrl.GetType().GetEvent("DragOver")
                ' add or remove our handlers, according to the "enable" arg
                If dendEvent IsNot Nothing AndAlso doendEvent IsNot Nothing Then
                    If enable Then
                        dendEvent.AddEventHandler(ctrl, New VB6DragDropEventHandler(AddressOf Control_DragDrop))
                        doendEvent.AddEventHandler(ctrl, New VB6DragOverEventHandler(AddressOf Control_DragOver))
                    Else
                        ' A new delegate for the same method and target compares equal, so
                        ' RemoveEventHandler detaches the one added earlier.
                        dendEvent.RemoveEventHandler(ctrl, New VB6DragDropEventHandler(AddressOf Control_DragDrop))
                        doendEvent.RemoveEventHandler(ctrl, New VB6DragOverEventHandler(AddressOf Control_DragOver))
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Marks the end of the initialization phase
    ''' </summary>
    Protected Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        ObjectIsInitializing = False
        ' With AutoScaleMode None, ScaleControl raises nothing, so Resize is raised here once.
        ' Otherwise ScaleControl raises it.
        If AutoScaleMode = System.Windows.Forms.AutoScaleMode.None Then RaiseEvent Resize()

        ' do the post-processing at runtime
        If Not VB6Utils.IsDesignMode Then
            ' Hiding goes through MyBase because the shadowed Visible raises an error when
            ' InvisibleAtRuntime is set.
            If InvisibleAtRuntime Then MyBase.Visible = False

            _ambientProps.SetUserMode(True)

            ' reassign the picture of each child VB6Image
            For Each ctrl As Object In Controls6
                Dim img As VB6Image = TryCast(ctrl, VB6Image)
                ' Reassigning the same Picture runs the VB6Image setter again, now that
                ' initialization has finished.
                If img IsNot Nothing Then img.Picture = img.Picture
            Next

            ' set the RealDataSource property for all bound controls
            For Each impl As IVB6BoundControl In BoundControls
                ' This runs after initialization, so every bound control's DataMember has
                ' already been assigned.
                impl.RealDataSource = VB6Utils.SetRealDataSource(impl, Nothing, Me, impl.DataMember)
            Next

            ' reassign AcceptButton and CancelButton so that they propagate to the parent
            If AcceptButton IsNot Nothing Then AcceptButton = AcceptButton
            If CancelButton IsNot Nothing Then CancelButton = CancelButton

            ' register keyboard handlers on child controls
            If KeyPreview Then RegisterAllKeyboardControls(True)
        End If
    End Sub

    ' evaluate endpoint of a line drawn with the Circle method given the 
    ' sector's center, radius, aspect ratio and angle
    Private Function EvalLineEndPoint(ByVal x As Single, ByVal y As Single, ByVal length As Single, _
            ByVal aspect As Single, ByVal radians As Double) As System.Drawing.Point
        ' we get values in user-defined scale coordinates
        Dim endX As Single = CSng(length * Math.Cos(radians))
        Dim endY As Single = CSng(length * Math.Sin(radians))

        ' The angle arrives mirrored, so with a positive ScaleHeight a negative sine points up
        ' on screen. The arc rectangle is normalized to pixel space. Negating the offsets for
        ' a negative ScaleWidth or ScaleHeight therefore keeps the line on the same side as
        ' the arc.
        If ScaleWidth < 0 Then endX = -endX
        If ScaleHeight < 0 Then endY = -endY

        ' next, take into account the aspect ratio
        If aspect < 1 Then endY *= aspect Else If aspect > 1 Then endX /= aspect
        ' Aspect is applied exactly as in Circle, so the line ends on the ellipse. Example:
        ' length 100, aspect 0.5 and angle 3π/2 give endY = -100, which becomes -50.
        Return ScaleCoordsToPixels(x + endX, y + endY)
    End Function

    ''' <summary>
    ''' Returns True if events for this control should bypass most code
    ''' </summary>
    ''' <returns>true in design mode, when the control is being
    ''' initialized, or when the application is exiting</returns>
    Public Function EventsAreDisabled() As Boolean Implements IVB6ComponentContainer.EventsAreDisabled
        Return VB6Utils.IsDesignMode OrElse ObjectIsInitializing OrElse VB6Methods.internal_ApplicationIsExiting
    End Function

    ' fire the GotFocus and LostFocus events
    Private Sub FireFocusEvent(ByVal eventName As String)
        ' When no child can take the focus and the control has an array index, the event is
        ' dispatched once with the derived UserControl class as the source type. It is then
        ' dispatched again below, with the source type the caller set.
        If Not VB6Utils.HasFocusableChildControls(Me) AndAlso Index >= 0 Then
            SetEventSourceType(True)
            VB6EventDispatcher.Raise(Me, eventName)
        End If

        VB6EventDispatcher.Raise(Me, eventName)
    End Sub

    ''' <summary>
    ''' Fires the Initialize event, if it hasn't been fired yet.
    ''' </summary>
    Protected Friend Sub FireInitializeEvent()
        ' The flag is set only after the handler returns. A handler that throws leaves it
        ' unset, so the next call fires Initialize again.
        If Not _initializeEventHasBeenFired Then
            UserControl_Initialize_VB6()
            ' set the flag
            _initializeEventHasBeenFired = True
        End If
    End Sub

    ''' <summary>
    ''' This method fires the InitProperties event.
    ''' </summary>
    Public Sub FireInitPropertiesEvent()
        UserControl_InitProperties()
    End Sub

    ' convert a length in pixels to our scale coords
    Friend Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single _
            Implements IVB6ControlContainer.FromPixelsX
        ' This is the inverse of ToPixelsX: 100 pixels at a ratio of 15 is 1500, plus
        ' ScaleLeft for positions.
        Dim value As Single = x * _ratioX
        ' if this is a regular coordinate and not a length, take into account ScaleLeft
        If Not isSize Then value += ScaleLeft
        Return value
    End Function

    ' convert a length in pixels to our scale coords
    Friend Function FromPixelsY(ByVal y As Integer, _
            Optional ByVal isSize As Boolean = False, _
            Optional ByVal ignoreMenu As Boolean = False) As Single _
            Implements IVB6ControlContainer.FromPixelsY
        ' if this is a regular coordinate and not a length, take into account the menu
        If Not isSize AndAlso Not ignoreMenu Then y -= VB6Utils.GetMainMenuHeight(Me)
        Dim value As Single = y * _ratioY
        If Not isSize Then value += ScaleTop
        Return value
    End Function

    ' Generate an accessible name if the property hasn't been specified
    Private Sub GenerateAccessibleName()
        ' This runs only when an application accessible name is configured and this control
        ' has none, so an explicit name here is never overwritten. Child names, however, are
        ' always overwritten.
        If Not String.IsNullOrEmpty(VB6Config.AccessibleAppName) AndAlso _
            String.IsNullOrEmpty(Me.AccessibleName) Then
            ' With an empty Name, AccessibleName is just the prefix. With an empty prefix, it
            ' starts with a dot, for example ".UserCtl1".
            Dim prefix As String = ""
            If TypeOf Parent Is VB6UserControl Then
                If Not String.IsNullOrEmpty(CType(Parent, VB6UserControl).AccessibleName) Then
                    prefix = CType(Parent, VB6UserControl).AccessibleName
                ElseIf Not String.IsNullOrEmpty(CType(Parent, VB6UserControl).Name) Then
                    prefix = CType(Parent, VB6UserControl).Name
                End If
            ElseIf TypeOf Parent Is VB6Form Then
                If Not String.IsNullOrEmpty(CType(Parent, VB6Form).AccessibleName) Then
                    prefix = CType(Parent, VB6Form).AccessibleName
                ElseIf Not String.IsNullOrEmpty(CType(Parent, VB6Form).Name) Then
                    prefix = CType(Parent, VB6Form).Name
                End If
            ElseIf TypeOf Parent Is VB6PictureBox Then
                If Not String.IsNullOrEmpty(CType(Parent, VB6PictureBox).AccessibleName) Then
                    prefix = CType(Parent, VB6PictureBox).AccessibleName
                ElseIf Not String.IsNullOrEmpty(CType(Parent, VB6PictureBox).Name) Then
                    prefix = CType(Parent, VB6PictureBox).Name
                End If
            ElseIf TypeOf Parent Is VB6FrameNoBorder Then
                If Not String.IsNullOrEmpty(CType(Parent, VB6FrameNoBorder).AccessibleName) Then
                    prefix = CType(Parent, VB6FrameNoBorder).AccessibleName
                ElseIf Not String.IsNullOrEmpty(CType(Parent, VB6FrameNoBorder).Name) Then
                    prefix = CType(Parent, VB6FrameNoBorder).Name
                End If
            End If

            ' combine with this control's name
            Me.AccessibleName = If(String.IsNullOrEmpty(Name), prefix, String.Format("{0}.{1}", prefix, Name))

            ' and also name the children
            For i As Integer = 0 To Controls.Count - 1
                Dim child As Control = Controls(i)
                GenerateChildrenAccessibleName(child, Me.AccessibleName)
            Next
        End If
    End Sub

    ' Recursive sub that generates an accessible name for any child control
    Private Sub GenerateChildrenAccessibleName(ByVal ctrl As Control, _
                Optional ByVal parentName As String = "")
        ' Names nest through the parents: a TextBox inside a Panel inside UserCtl1 on Form1
        ' becomes something like "Form1.UserCtl1.Panel_0.TextBox_1". The counter belongs to
        ' this instance and is never reset, so a second call keeps counting.
        ctrl.AccessibleName = parentName & "." & TypeName(ctrl) & "_" & _accessibleNameIndex
        _accessibleNameIndex += 1
        If ctrl.HasChildren Then
            ' and also name the children
            For i As Integer = 0 To ctrl.Controls.Count - 1
                Dim child As Control = ctrl.Controls(i)
                GenerateChildrenAccessibleName(child, ctrl.AccessibleName)
            Next
        End If
    End Sub

    ' return the innermost child control at the given point (or Nothing)
    Private Function GetChildControlAtPoint(ByVal parentCtrl As Control, ByVal pt As System.Drawing.Point) As Control
        Dim childCtrl As Control = _
            parentCtrl.GetChildAtPoint(pt, GetChildAtPointSkip.Invisible Or GetChildAtPointSkip.Disabled)
        ' if childCtrl is a container, drill down to its children
        If Not childCtrl Is Nothing AndAlso Not childCtrl Is parentCtrl AndAlso childCtrl.HasChildren Then
            Dim realChild As Control = GetChildControlAtPoint(childCtrl, childCtrl.PointToClient(parentCtrl.PointToScreen(pt)))
            If Not realChild Is Nothing Then Return realChild
        End If
        Return childCtrl
    End Function

    ' allow descendants to expose the collection of controls they contain
    Protected Overridable Function GetContainedControls() As IEnumerable(Of Object)
        ' Derived classes can return a valid non-empty list
        Return Nothing
    End Function

    Private Function IVB6HasChildControls_GetContainedControls() As IEnumerable(Of Object) Implements IVB6HasChildControls.GetContainedControls
        Return Me.GetContainedControls()
    End Function

    ' Allocate the back surface of the DoubleBuffer
    Private Function GetDoubleBufferGraphics() As Graphics
        If _doubleBufferGraphics Is Nothing Then
            If _doubleBufferContext Is Nothing Then _doubleBufferContext = New BufferedGraphicsContext
            ' Make the control's border transparent
            Dim borderSize As Size = VB6Utils.GetBorderSize(Me)
            _doubleBufferRect = New Rectangle(0, 0, MyBase.Width - borderSize.Width, MyBase.Height - borderSize.Height)
            _doubleBufferGraphics = _doubleBufferContext.Allocate(CreateGraphics(), _doubleBufferRect)
            _doubleBufferGraphics.Graphics.Clear(BackColor)
            If Not Picture Is Nothing Then DrawPicture(_doubleBufferGraphics.Graphics)
        End If
        Return _doubleBufferGraphics.Graphics
    End Function

    ' Returns true if the usercontrol contains at least one focusable
    ' child control
    Protected Function HasFocusableChildControls() As Boolean
        Return VB6Utils.HasFocusableChildControls(Me)
    End Function

    ' Derived classes can override this method
    Protected Overridable Sub InitializeComponents()
    End Sub

    Private Sub InvalidateMe()
        ' Suppressed while a Paint handler runs, so drawing there doesn't queue another paint.
        If Not _ignoreInvalidate Then Invalidate()
    End Sub

    ''' <summary>
    ''' The Line method draws a line starting at the position specified by
    ''' the <see cref="CurrentX"/> and <see cref="CurrentY"/> properties.
    ''' </summary>
    ''' <param name="options">One or more <see cref="VBRUN.GraphicsOptions"/> enumeration values</param>
    ''' <param name="x2">The x-coordinate of the endpoint of the line.</param>
    ''' <param name="y2">The y-coordinate of the endpoint of the line.</param>
    ''' <param name="color">The color of the line. If omitted, the ForeColor is used.</param>
    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Line(ByVal options As VBRUN.GraphicsOptions, _
        ByVal x2 As Single, ByVal y2 As Single, _
        Optional ByVal color As Integer = &H80000000) Implements IVB6GraphicsSupport.Line
        ' The short form draws from CurrentX/CurrentY. A Step meant for the end point
        ' therefore becomes Step2, which the full overload adds to the start point.
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            options = (options And Not VBRUN.GraphicsOptions.Step) Or VBRUN.GraphicsOptions.Step2
        End If
        ' The default &H80000000 stands for an omitted colour: the ForeColor.
        Line(options, CurrentX, CurrentY, x2, y2, If(color = &H80000000, Nothing, CObj(color)))
    End Sub

    ''' <summary>
    ''' The Line method draws a line or a box.
    ''' </summary>
    ''' <param name="options">One or more <see cref="VBRUN.GraphicsOptions"/> enumeration values</param>
    ''' <param name="x1">The x-coordinate of the start of the line.</param>
    ''' <param name="y1">The y-coordinate of the start of the line.</param>
    ''' <param name="x2">The x-coordinate of the endpoint of the line.</param>
    ''' <param name="y2">The y-coordinate of the endpoint of the line.</param>
    ''' <param name="color">The color of the line. If omitted, the ForeColor is used.</param>
    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Line(ByVal options As VBRUN.GraphicsOptions, _
        ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, _
        Optional ByVal color As Object = Nothing) Implements IVB6GraphicsSupport.Line
        ' get default color if necessary
        If color Is Nothing Then color = ForeColor

        ' With Step, the start point is an offset from CurrentX/CurrentY.
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            ' coordinates aren't absolute
            x1 += CurrentX
            y1 += CurrentY
        End If
        ' Step2 is applied after Step, so the end is relative to the final start point.
        ' CurrentX 100, Step with x1 = 10 and Step2 with x2 = 5 give a start of 110 and an end
        ' of 115.
        If (options And VBRUN.GraphicsOptions.Step2) <> 0 Then
            ' coordinates aren't absolute
            x2 += x1
            y2 += y1
        End If

        ' convert coords to pixels
        Dim pt1 As System.Drawing.Point = ScaleCoordsToPixels(x1, y1)
        Dim pt2 As System.Drawing.Point = ScaleCoordsToPixels(x2, y2)

        ' Raster operations other than vbCopyPen don't go through GDI+ pens; they are drawn by
        ' APIWrappers. Both exits below leave CurrentX and CurrentY unchanged.
        If DrawMode <> VBRUN.DrawModeConstants.vbCopyPen Then
            ' With a solid FillStyle, the BoxFilled flag is added whether or not Box was
            ' requested.
            If FillStyle = VBRUN.FillStyleConstants.vbFSSolid Then
                ' if FillStyle is solid, we just draw a filled box
                options = options Or VBRUN.GraphicsOptions.BoxFilled
            End If
            Dim dotNetColor As Color = VB6Support.FromOleColor6(color)
            ' In AutoRedraw mode the API draws into the persistent buffer. Otherwise it draws
            ' through the window handle, and the result is not kept by this control.
            If AutoRedraw Then
                Dim gr As Graphics = AllocateGraphics()
                APIWrappers.DrawLine(gr, pt1, pt2, dotNetColor, DrawMode, DrawStyle, options, DrawWidth)
                ReleaseGraphics(gr)
                Return
            End If
            ' draw directly on the device
            APIWrappers.DrawLine(Handle, pt1, pt2, dotNetColor, DrawMode, DrawStyle, options, DrawWidth)
            Return
        End If

        ' grab the graphic object to draw on
        Dim g As Graphics = AllocateGraphics()

        ' Box fills the inside with FillColor and FillStyle and outlines it with the line
        ' color. BoxFilled fills solidly with the line color and draws no separate outline.
        If (options And VBRUN.GraphicsOptions.Box) <> 0 Then
            ' draw a rectangle
            Dim rectLeft As Integer = Math.Min(pt1.X, pt2.X)
            Dim rectTop As Integer = Math.Min(pt1.Y, pt2.Y)
            ' Width and height are absolute pixel distances, so the corners can be given in
            ' any order or with flipped axes.
            Dim rectWidth As Integer = Math.Abs(pt2.X - pt1.X)
            Dim rectHeight As Integer = Math.Abs(pt2.Y - pt1.Y)
            Dim rect As New Rectangle(rectLeft, rectTop, rectWidth, rectHeight)
            ' The fill is drawn before the outline, so the border stays visible.
            If FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    g.FillRectangle(br, rect)
                End Using
            End If
            Using pen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, DrawMode, FillColor, FillStyle, Drawing2D.LineCap.Flat)
                g.DrawRectangle(pen, rect)
            End Using
        ElseIf (options And VBRUN.GraphicsOptions.BoxFilled) <> 0 Then
            Dim rectLeft As Integer = Math.Min(pt1.X, pt2.X)
            Dim rectTop As Integer = Math.Min(pt1.Y, pt2.Y)
            Dim rectWidth As Integer = Math.Abs(pt2.X - pt1.X)
            Dim rectHeight As Integer = Math.Abs(pt2.Y - pt1.Y)
            Dim rect As New Rectangle(rectLeft, rectTop, rectWidth, rectHeight)
            Using br As Brush = VB6Utils.CreateBrush(color, VBRUN.FillStyleConstants.vbFSSolid)
                g.FillRectangle(br, rect)
            End Using
        Else
            ' Plain lines use round caps; boxes and circles use flat caps.
            Using pen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, DrawMode, FillColor, FillStyle, Drawing2D.LineCap.Round)
                g.DrawLine(pen, pt1, pt2)
            End Using
        End If

        ' release the graphic object
        ReleaseGraphics(g)

        ' save current position
        CurrentX = x2
        ' CurrentX and CurrentY move to the end point after Step and Step2 have been applied.
        CurrentY = y2
    End Sub

    Public Shadows Sub Move( _
    ByVal left As Single, _
    Optional ByVal top As Single = Single.MinValue, _
    Optional ByVal width As Single = Single.MinValue, _
    Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move

        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        MyBase.OnControlAdded(e)
        ' e.Control is a direct child. Children added after initialization get the forwarding
        ' handlers here.
        If KeyPreview Then RegisterKeyboardEvents(e.Control, True)
    End Sub

    Protected Overrides Sub OnControlRemoved(ByVal e As ControlEventArgs)
        MyBase.OnControlRemoved(e)
        If KeyPreview Then RegisterKeyboardEvents(e.Control, False)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)

        SetEventSourceType()
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    ''' <summary>
    ''' Raise the OLEDragOver event when the mouse enters the control.
    ''' </summary>
    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)

        SetEventSourceType()
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)

        ' Create a DragEventArgs for a Leave action
        Dim dropEventArgs As DragEventArgs = VB6Utils.CreateDragEventArgs()

        ' DragLeave carries no DragEventArgs, so an empty one is created for the dispatcher.
        SetEventSourceType()
        VB6Utils.DispatchOLEDragOverEvent(Me, dropEventArgs, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)

        SetEventSourceType()
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)

        ' raise the appropriate AmbientChanged events
        RaiseAmbientChangedOnFocusShift()

        ' fire the EnterFocus event
        SetEventSourceType()
        ' EnterFocus is raised before GotFocus; in OnLeave, ExitFocus comes before LostFocus.
        VB6EventDispatcher.Raise(Me, "EnterFocus")
        FireFocusEvent("GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' do nothing else if help was successfully shown
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            ' The base handler runs only when VB6 help could not be shown.
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)

        SetEventSourceType()
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)

        SetEventSourceType()
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)

        SetEventSourceType()
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        MyBase.OnLeave(e)

        ' raise the appropriate AmbientChanged events
        RaiseAmbientChangedOnFocusShift()

        ' fire the ExitFocus and LostFocus events
        SetEventSourceType()
        VB6EventDispatcher.Raise(Me, "ExitFocus")
        FireFocusEvent("LostFocus")
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' At the first OnLoad event, this control's container is accessible
        GenerateAccessibleName()

        ' Call the Initialize event and load the bound controls here
        FireInitializeEvent()

        ' load any DB data associated with bound controls
        VB6Utils.InitializeBoundControls(Me)
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)

        SetEventSourceType()
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)

        SetEventSourceType()
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        SetEventSourceType()
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        VB6Utils.NotifyMouseLeave(Me)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        SetEventSourceType()
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)

        SetEventSourceType()
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' exit if we're asked to ignore this Paint event
        If IgnoreNextPaintEvent Then
            ' IgnoreNextPaintEvent is one-shot: it is cleared here, and the whole paint is
            ' skipped, including lightweight children.
            IgnoreNextPaintEvent = False
            Exit Sub
        End If

        ' copy shared graphic to screen in AutoRedraw mode
        If Not AutoRedrawGraphics Is Nothing Then
            ' An existing buffer is copied to the screen even if AutoRedraw has since been
            ' switched off.
            RenderAutoRedrawGraphics(e.Graphics)
        Else
            ' if Picture is defined and BackgroundImageLayout = None,
            ' VB6 draws it in the top-left corner
            If Not Picture Is Nothing AndAlso MyBase.BackgroundImageLayout = ImageLayout.None Then
                ' The picture is offset by the main menu height so it starts below the menu.
                e.Graphics.DrawImage(Picture, 0, VB6Utils.GetMainMenuHeight(Me), Picture.Width, Picture.Height)
            End If
        End If

        ' The Paint event is raised only when AutoRedraw is False. In AutoRedraw mode the
        ' buffer alone provides the image.
        If Not AutoRedraw Then
            ' invoke client's user drawing code
            Try
                ' While user Paint code runs, drawing methods must not call Invalidate or
                ' Refresh. Otherwise every paint would schedule another one.
                _ignoreInvalidate = True
                ' AllocateGraphics returns the double-buffer back surface only while this flag
                ' is set. Drawing done outside a Paint handler goes straight to the screen.
                _useDoubleBufferGraphics = DoubleBuffered
                VB6Utils.DispatchEvent(Me, "Paint")
                ' This tells the Picture setter that a paint already happened during its
                ' ClearGraphics call.
                _paintEventFired = True
            Finally
                ' if the control is doublebuffered, the user code has drawn in 
                ' the back surface of _doubleBufferGraphics: render the image
                ' on the screen and then release the resources
                If _doubleBufferGraphics IsNot Nothing Then
                    ' The Finally block runs even if the handler throws, so both flags are
                    ' always restored. The back buffer is discarded after each paint and
                    ' re-created at the current size the next time it is needed.
                    _doubleBufferGraphics.Render(e.Graphics)
                    If _doubleBufferGraphics.Graphics IsNot Nothing Then _doubleBufferGraphics.Graphics.Dispose()
                    Functions.DisposeClear(_doubleBufferGraphics)
                End If
                _useDoubleBufferGraphics = False
                _ignoreInvalidate = False
            End Try
        End If

        ' redraw any lightweight VB6Image or VB6Label control
        VB6Utils.RefreshLightweightControls(Me, e.Graphics)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' If AutoRedraw is True, expand the saved graphics
        If AutoRedrawGraphics IsNot Nothing Then
            ' allow to make the surface bigger, but never smaller
            Dim newWidth As Integer = Math.Max(MyBase.Width, AutoRedrawRect.Width)
            ' The buffer only grows. A 200x100 surface resized to 150x300 becomes 200x300, so
            ' drawings outside the visible area survive shrinking and growing back.
            Dim newHeight As Integer = Math.Max(MyBase.Height, AutoRedrawRect.Height)
            Dim rect As New Rectangle(0, 0, newWidth, newHeight)
            ' Nothing is reallocated when neither dimension grows, for example when the
            ' control shrinks in both directions.
            If rect.Width <> AutoRedrawRect.Width OrElse rect.Height <> AutoRedrawRect.Height Then
                ' allocate a new AutoRedrawGraphics but preserve the current contents 
                Dim newGraphics As BufferedGraphics = AutoRedrawContext.Allocate(CreateGraphics(), rect)

                ' fill the area with background color
                newGraphics.Graphics.Clear(MyBase.BackColor)
                ' transfer the existing bitmap
                APIWrappers.CopyGraphics(AutoRedrawGraphics.Graphics, newGraphics.Graphics, rect)
                ' release resources of the previous surface 
                If AutoRedrawGraphics.Graphics IsNot Nothing Then AutoRedrawGraphics.Graphics.Dispose()
                Functions.DisposeClear(AutoRedrawGraphics)
                AutoRedrawGraphics = newGraphics
                AutoRedrawRect = rect
            End If
        End If

        ' The buffer is grown before the base handler runs and before Resize is raised, so
        ' drawing from a Resize handler lands on a surface of the new size.
        MyBase.OnResize(e)
        ' ScaleWidth and ScaleHeight are derived from the client size, so a resize during
        ' initialization would change them; reassigning the saved values recomputes the
        ' ratios. Example: 1000 units over 200 pixels is a ratio of 5. After growing to 400
        ' pixels the getter would report 2000, and setting 1000 again makes the ratio 2.5.
        If ObjectIsInitializing AndAlso ScaleMode = VBRUN.ScaleModeConstants.vbUser Then
            ' restore original values
            ScaleWidth = _saveScaleWidth
            ScaleHeight = _saveScaleHeight
        End If
        ' At design time, Resize is raised only when DesignTimeResize is set, and then with a
        ' plain RaiseEvent instead of the dispatcher.
        If Not EventsAreDisabled() Then
            SetEventSourceType()
            VB6EventDispatcher.Raise(Me, "Resize")
        ElseIf VB6Utils.IsDesignMode AndAlso DesignTimeResize Then
            ' raise the Resize event at design time if requested
            RaiseEvent Resize()
        End If
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)

        SetEventSourceType()
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)

        ' Raise events only if the visibility actually changed
        If Visible <> _visible Then

            ' _visible starts False, so Show is raised the first time the control becomes
            ' visible.
            If Visible Then
                ' The ambient container is set only when showing with a parent; hiding leaves
                ' it unchanged.
                If Not MyBase.Parent Is Nothing Then
                    ' set the container of the ambient properties
                    _ambientProps.SetContainer(MyBase.Parent)
                End If
                SetEventSourceType()
                VB6EventDispatcher.Raise(Me, "Show")
            Else
                SetEventSourceType()
                VB6EventDispatcher.Raise(Me, "Hide")
            End If
        End If

        ' remember the current visibility
        _visible = Visible
    End Sub

    ''' <summary>
    ''' This cast operator makes it possible to assign a VB6UserControl object to a Variant
    ''' (<see cref="VB6Variant"/>).
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6UserControl) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6UserControl)(obj)
    End Operator

    ''' <summary>
    ''' This cast operator makes it possible to assign a Variant (<see cref="VB6Variant"/>)
    ''' to a VB6UserControl.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal [var] As VB6Variant) As VB6UserControl
        Return VB6Variant.ConvertToType(Of VB6UserControl)([var])
    End Operator

    ''' <summary>
    ''' Draws all or part of a picture on the control.
    ''' </summary>
    ''' <param name="picture">The image to draw.</param>
    ''' <param name="x1">The x-coordinate of the destination point.</param>
    ''' <param name="y1">The y-coordinate of the destination point.</param>
    ''' <param name="width1">The width of the destination area.</param>
    ''' <param name="height1">The height of the destination area.</param>
    ''' <param name="x2">The x-coordinate of the source point.</param>
    ''' <param name="y2">The y-coordinate of the source point.</param>
    ''' <param name="width2">The width of the source area.</param>
    ''' <param name="height2">The height of the source area.</param>
    ''' <param name="opcode">Ignored.</param>
    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub PaintPicture(ByVal picture As System.Drawing.Image, _
        ByVal x1 As Single, ByVal y1 As Single, Optional ByVal width1 As Single = Single.MinValue, _
        Optional ByVal height1 As Single = Single.MinValue, _
        Optional ByVal x2 As Single = 0, _
        Optional ByVal y2 As Single = 0, _
        Optional ByVal width2 As Single = -1, _
        Optional ByVal height2 As Single = -1, _
        Optional ByVal opcode As VBRUN.DrawModeConstants = VBRUN.DrawModeConstants.vbNop) Implements IVB6GraphicsSupport.PaintPicture
        ' A Nothing picture draws nothing and raises no error.
        If picture IsNot Nothing Then
            ' convert the coordinates to pixels
            Dim gr As Graphics = AllocateGraphics()
            ' The destination point is shifted by ScaleLeft and ScaleTop but not by the menu
            ' height.
            Dim pt1 As System.Drawing.Point = ScaleCoordsToPixels(x1, y1, False, True)
            ' The source point is converted as a size, so it is a pixel offset into the
            ' picture, unaffected by ScaleLeft and ScaleTop.
            Dim pt2 As System.Drawing.Point = ScaleCoordsToPixels(x2, y2, True, False)
            Dim size1 As System.Drawing.Point, size2 As System.Drawing.Point

            ' convert the size properties to pixels
            If width2 < 0 Then size2.X = picture.Width - pt2.X Else size2.X = ToPixelsX(width2, True)
            ' A negative source size means "up to the picture's edge": a 10-pixel offset into
            ' a 64-pixel image leaves a source width of 54. An omitted destination size copies
            ' the source size, so nothing is stretched.
            If height2 < 0 Then size2.Y = picture.Height - pt2.Y Else size2.Y = ToPixelsY(height2, True)
            If width1 = Single.MinValue Then size1.X = size2.X Else size1.X = ToPixelsX(width1, True)
            If height1 = Single.MinValue Then size1.Y = size2.Y Else size1.Y = ToPixelsY(height1, True)

            ' create the RectangleF objects expected by the DrawImage method
            Dim destRect As New RectangleF(pt1.X, pt1.Y, size1.X, size1.Y)
            Dim srcRect As New RectangleF(pt2.X, pt2.Y, size2.X, size2.Y)

            ' copy a portion of the image
            gr.DrawImage(picture, destRect, srcRect, GraphicsUnit.Pixel)
            ReleaseGraphics(gr)
        End If
    End Sub

    ''' <summary>
    ''' Convert a (X,Y) point in pixels into scale coordinates
    ''' </summary>
    ''' <param name="x">The x-coordinate in pixels</param>
    ''' <param name="y">The y-coordinate in pixels</param>
    ''' <param name="isSize">If true, values are sizes</param>
    ''' <param name="ignoreMenu">If true, the menu height isn't considered</param>
    Friend Function PixelsToScaleCoords(ByVal x As Integer, ByVal y As Integer, _
            Optional ByVal isSize As Boolean = False, _
            Optional ByVal ignoreMenu As Boolean = False) As PointF
        Return New PointF(FromPixelsX(x, isSize), FromPixelsY(y, isSize, ignoreMenu))
    End Function

    ''' <summary>
    ''' The Point method returns the color at the specified coordinates on the object.
    ''' </summary>
    ''' <param name="x">The x-coordinate of the point in the current scale.</param>
    ''' <param name="y">The y-coordinate of the point in the current scale.</param>
    ''' <returns>The color of the point at the specified coordinates</returns>
    Public Function Point(ByVal x As Single, ByVal y As Single) As Integer Implements IVB6GraphicsSupport.[Point]
        ' convert coordinates to pixels
        Dim pt As System.Drawing.Point = ScaleCoordsToPixels(x, y)
        Dim gr As Graphics = AllocateGraphics()
        ' If an hDC is outstanding, its Graphics is released first. In AutoRedraw mode it can
        ' be the very buffer Graphics used here, which can't hand out a second HDC while one
        ' is outstanding. It is reacquired afterwards, and _hDC may then hold a different
        ' value than callers saw before.
        If _hDC <> 0 Then _hDCGraphics.ReleaseHdc()
        ' In AutoRedraw mode the color is read from the persistent buffer. Otherwise it is
        ' read from a Graphics created on the window.
        Dim col As Integer = APIWrappers.GetPixelColor(gr.GetHdc(), pt.X, pt.Y)
        gr.ReleaseHdc()
        If _hDC <> 0 Then _hDC = _hDCGraphics.GetHdc().ToInt32()
        ReleaseGraphics(gr)
        Return col
    End Function

    ''' <summary>
    ''' The PopupMenu method displays a pop-up menu at the current 
    ''' mouse pointer location or at specified coordinates.
    ''' </summary>
    ''' <param name="menu">The menu to display as a pop-up menu.</param>
    ''' <param name="flags">A combination of <see cref="VBRUN.MenuControlConstants"/> values.</param>
    ''' <param name="x">An x-coordinate in the current scale. If omitted, the mouse pointer's x-position 
    ''' is used.</param>
    ''' <param name="y">A y-coordinate in the current scale. If omitted, the mouse pointer's y-position 
    ''' is used.</param>
    ''' <param name="boldCommand">The menu item to display in bold text.</param>
    Public Sub PopupMenu(ByVal menu As VB6Menu, _
        Optional ByVal flags As VBRUN.MenuControlConstants = VBRUN.MenuControlConstants.vbPopupMenuLeftAlign, _
        Optional ByVal x As Single = Single.MinValue, _
        Optional ByVal y As Single = Single.MinValue, _
        Optional ByVal boldCommand As Object = Nothing)

        Dim menuPoint As System.Drawing.Point = PointToClient(MousePosition)
        ' The given point is used only when both x and y are supplied. If either is omitted,
        ' the menu appears at the mouse position.
        If x <> Single.MinValue AndAlso y <> Single.MinValue Then
            ' x,y are scale coordinates in accord with ScaleMode
            menuPoint = ScaleCoordsToPixels(x, y)
        End If

        ' do the work
        VB6Utils.ShowPopupMenu(Me, menu, flags, menuPoint, boldCommand)
    End Sub

    ''' <summary>
    ''' The Print method prints text on the control.
    ''' </summary>
    ''' <param name="arguments">A list of expressions to print.</param>
    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Print(ByVal ParamArray arguments() As Object) Implements IVB6GraphicsSupport.Print
        VB6Utils.DrawText(Me, Me, arguments)
    End Sub

    ''' <summary>
    ''' Prints the arguments and then a new line.
    ''' </summary>
    ''' <param name="arguments">A list of expressions to print.</param>
    Public Sub PrintLine(ByVal ParamArray arguments() As Object)
        ' The array is passed as the ParamArray itself, so the arguments print as if they had
        ' been given to Print directly.
        Print(arguments)
        Print(vbCrLf)
    End Sub

    ' this emulates the VB6 behavior of setting the focus to the first
    ' control when the usercontrol is clicked (WM_MOUSEACTIVATE)
    Private Sub ProcessMouseActivate()
        Dim pt As System.Drawing.Point = PointToClient(MousePosition)
        Dim ctrl As Control = GetChildControlAtPoint(Me, pt)

        ' if the control beneath cursor can't get focus find the control
        ' with the lowest TabIndex value that can be focused
        Dim potentialFocus As Control, minTabIndex As Integer
        ' A focusable control under the cursor gets focus from the click itself, so nothing is
        ' done here.
        If ctrl Is Nothing OrElse Not ctrl.CanFocus Then
            potentialFocus = Nothing
            minTabIndex = Integer.MaxValue
            For Each obj As Object In Controls6
                Dim cp As Control = TryCast(obj, Control)
                If Not cp Is Nothing AndAlso cp.CanFocus AndAlso cp.TabStop Then
                    ' If a tab-stop child already has focus, focus is left where it is.
                    If cp.Focused Then
                        ' one control has already the focus
                        Exit Sub
                    End If
                    ' The strict less-than keeps the first control in Controls6 order when
                    ' TabIndex values are equal.
                    If cp.TabIndex < minTabIndex Then
                        potentialFocus = cp
                        minTabIndex = cp.TabIndex
                    End If
                End If
            Next
            ' if we identified a potential focus candidate, focus it
            If Not potentialFocus Is Nothing Then potentialFocus.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Notifies that a property has been changed
    ''' </summary>
    ''' <param name="propertyName">The name of the property</param>
    Protected Sub PropertyChanged(Optional ByVal propertyName As String = Nothing)
        ' Only the name is recorded. Empty or Nothing names are ignored, and a repeated name
        ' overwrites the same entry.
        If Not String.IsNullOrEmpty(propertyName) Then
            _changedProperties(propertyName) = True
        End If
    End Sub

    ''' <summary>
    ''' The PSet method sets a point to the specified color.
    ''' </summary>
    ''' <param name="options">One or more <see cref="VBRUN.GraphicsOptions"/> enumeration values</param>
    ''' <param name="x">The x-coordinate of the point in the current scale.</param>
    ''' <param name="y">The y-coordinate of the point in the current scale.</param>
    ''' <param name="color">The color used to set the point. If omitted, 
    ''' the <see cref="ForeColor"/> property is used. </param>
    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub PSet(ByVal options As VBRUN.GraphicsOptions, ByVal x As Single, ByVal y As Single, Optional ByVal color As Object = Nothing) Implements IVB6GraphicsSupport.PSet
        ' draw a line as long as the DrawWidth
        Dim pixelX As Single = FromPixelsX(DrawWidth, True)
        ' A dot is drawn as a horizontal line DrawWidth pixels long. FromPixelsX with isSize
        ' True converts only the length, so ScaleLeft is ignored. At a ratio of 15 with
        ' DrawWidth 3, the line runs from x to x + 45, and because Line stores its end point,
        ' CurrentX ends at x + 45.
        Line(options Or VBRUN.GraphicsOptions.Step2, x, y, pixelX, 0, color)
    End Sub

    ' Raise the AmbientChanged event when focus shifts in or out
    Private Sub RaiseAmbientChangedOnFocusShift()
        ' only Buttons have a DisplayAsDefault property
        If TypeOf Me Is IButtonControl Then
            SetEventSourceType()
            AmbientProps_AmbientChanged("DisplayAsDefault")
        End If
    End Sub

    Private Sub RefreshMe()
        ' Suppressed under the same condition as InvalidateMe.
        If Not _ignoreInvalidate Then Refresh()
    End Sub

    ' add or remove keyboard handlers to/from all the controls in the collection
    Private Sub RegisterAllKeyboardControls(ByVal register As Boolean)
        For Each ctrl As Object In Controls6
            RegisterKeyboardEvents(TryCast(ctrl, Control), register)
        Next
    End Sub

    Private Sub RegisterKeyboardEvents(ByVal ctrl As Control, ByVal register As Boolean)
        If Not ctrl Is Nothing Then
            ' _registeredControls keeps handlers from being attached twice, which would raise
            ' each forwarded key event twice. Removal is skipped for controls that were never
            ' registered.
            If register AndAlso Not _registeredControls.Contains(ctrl) Then
                AddHandler ctrl.KeyPress, AddressOf Control_KeyPress
                AddHandler ctrl.KeyDown, AddressOf Control_KeyDown
                AddHandler ctrl.KeyUp, AddressOf Control_KeyUp
                _registeredControls.Add(ctrl)
            ElseIf Not register AndAlso _registeredControls.Contains(ctrl) Then
                RemoveHandler ctrl.KeyPress, AddressOf Control_KeyPress
                RemoveHandler ctrl.KeyDown, AddressOf Control_KeyDown
                RemoveHandler ctrl.KeyUp, AddressOf Control_KeyUp
                _registeredControls.Remove(ctrl)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Releases the graphics object. 
    ''' </summary>
    ''' <param name="gr">The Graphics object to be released.</param>
    Protected Sub ReleaseGraphics(ByVal gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        ' The AutoRedraw and double-buffer surfaces are shared and outlive the call, so they
        ' are never disposed here. The invalidate makes the screen pick up the new content,
        ' unless a Paint handler is running.
        If AutoRedraw OrElse _useDoubleBufferGraphics Then
            ' merely invalidate the area to force a repaint
            InvalidateMe()
        Else
            ' otherwise, just get rid of the Graphics object
            gr.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' If the control currently holds a device context, release it
    ''' </summary>
    Public Sub ReleaseHdc()
        If _hDC <> 0 Then
            Try
                ' release the device context
                Dim dcPointer As New IntPtr(_hDC)
                ' The HDC is handed back before ReleaseGraphics. ReleaseGraphics disposes the
                ' Graphics only outside AutoRedraw and double-buffer mode.
                _hDCGraphics.ReleaseHdc(dcPointer)
                ' release the GDI+ object too
                ReleaseGraphics(_hDCGraphics)
            Catch ex As Exception
                ' A failure is only traced. _hDC is still cleared below, so the next hDC read
                ' acquires a fresh context.
                Trace.WriteLine(String.Format("Error in {0}.ReleaseHdc method: {1}", Name, ex.Message))
            End Try
            _hDC = 0
        End If
    End Sub

    ' Render the content of the AutoRedraw graphics into the specified Graphics obj
    Private Function RenderAutoRedrawGraphics(ByVal gr As Graphics) As Boolean
        ' Returns False and draws nothing when no AutoRedraw buffer exists. A buffer can exist
        ' even while AutoRedraw is False, because it is never dropped when the property
        ' changes.
        If AutoRedrawGraphics Is Nothing Then Return False
        ' if _hDC is non-zero, release the current HDC to be sure that
        ' AutoRedrawGraphics has no pending GDI drawing
        If _hDC <> 0 Then _hDCGraphics.ReleaseHdc()
        AutoRedrawGraphics.Render(gr)
        ' reacquire the HDC if necessary
        If _hDC <> 0 Then _hDC = _hDCGraphics.GetHdc().ToInt32()
        Return True
    End Function

    ' Render the picture on the control
    Private Sub RenderPicture()
        If Not Picture Is Nothing Then
            ' set the BackgroundImageLayout property depending on the kind of Image
            If BackgroundImageLayout = ImageLayout.None Then
                ' With layout None, a Metafile is stretched and any other image keeps its
                ' native size. The base layout is written only when it differs.
                Dim layout As ImageLayout = If(TypeOf Picture Is Metafile, ImageLayout.Stretch, ImageLayout.None)
                If layout <> MyBase.BackgroundImageLayout Then MyBase.BackgroundImageLayout = layout
            ElseIf MyBase.BackgroundImageLayout <> BackgroundImageLayout Then
                MyBase.BackgroundImageLayout = BackgroundImageLayout
            End If

            ' take into account the borders
            Dim borderSize As Size = VB6Utils.GetBorderSize(Me)

            Dim gr As Graphics = AllocateGraphics()
            ' In AutoRedraw mode the picture is drawn into the buffer, scaled to the control's
            ' size minus its borders. Lightweight children are then redrawn so the picture
            ' doesn't cover them.
            If AutoRedraw Then
                ' draw the picture on the graphic surface
                gr.DrawImage(Picture, 0, 0, MyBase.Width - borderSize.Width, MyBase.Height - borderSize.Height)
                ' and redraw each lightweight child control
                VB6Utils.RefreshLightweightControls(Me, gr)
            Else
                ' Without AutoRedraw the picture itself comes from OnPaint; here only an
                ' existing buffer is copied.
                RenderAutoRedrawGraphics(gr)
            End If
            ReleaseGraphics(gr)

            InvalidateMe()
        End If
    End Sub

    ' Reset the state of the control.
    Private Sub ResetVariables()
        ' Called from Dispose. Fields are written directly, so SetUserScaleMode doesn't run
        ' and _ratioX and _ratioY keep their current values.
        _components6.Clear()
        ' reset scale coordinates
        _scaleMode = VBRUN.ScaleModeConstants.vbTwips
        _scaleLeft = 0
        _scaleTop = 0
        ' reset DrawStyle & DrawWidth
        _DrawStyle = VBRUN.DrawStyleConstants.vbSolid
        _drawWidth = 1
        ' reset CurrentX and CurrentY
        CurrentY = 0
        CurrentX = 0
        ' reset fill properties
        FillColor = Color.Black
        FillStyle = VBRUN.FillStyleConstants.vbFSTransparent
    End Sub

    ''' <summary>
    ''' The Scale method defines the coordinate system to be used for an object. 
    ''' </summary>
    ''' <param name="args">
    ''' If the method has no arguments, the scale reverts to twips.
    ''' If the method has four arguments, they represent the coordinates
    ''' of the upper-left and lower-right corners of the object.</param>
    <VB6Annotation(GraphicMethod:=True)> _
    Public Overloads Sub Scale(ByVal ParamArray args() As Single) Implements IVB6GraphicsSupport.Scale
        ' Any count other than 0 or 4 is rejected with an ArgumentException.
        If args.Length = 0 Then
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbTwips)
        ElseIf args.Length <> 4 Then
            Throw New ArgumentException("Invalid number of arguments")
        Else
            ' Call the property procs so that the ScaleMode property is set
            ScaleLeft = args(0)
            ScaleTop = args(1)
            ' Width and height are the differences between the corners. Scale(0, 100, 100, 0)
            ' gives ScaleTop 100 and ScaleHeight -100, an upward y axis. The first setter that
            ' changes the mode resets the origin before storing its own value; later setters
            ' find the mode already set to vbUser.
            ScaleWidth = args(2) - args(0)
            ScaleHeight = args(3) - args(1)
        End If
    End Sub

    ' Record the scale factor and raise the Resize event
    Protected Overrides Sub ScaleControl( _
        ByVal factor As System.Drawing.SizeF, _
        ByVal specified As System.Windows.Forms.BoundsSpecified)

        ' With AutoScaleMode None, the designer's setting, base scaling is skipped entirely
        ' and EndInit raises Resize instead.
        If AutoScaleMode <> System.Windows.Forms.AutoScaleMode.None Then
            ' The factors are stored before the base scales the children, so Resize handlers
            ' can read them.
            AutoScaleFactorHeight = factor.Height
            AutoScaleFactorWidth = factor.Width
            MyBase.ScaleControl(factor, specified)
            RaiseEvent Resize()
        End If
    End Sub

    ''' <summary>
    ''' Convert a (X,Y) point in scale coordinates into pixels
    ''' </summary>
    ''' <param name="x">The x-coordinate in the current scale</param>
    ''' <param name="y">The y-coordinate in the current scale</param>
    ''' <param name="isSize">If true, values are sizes</param>
    ''' <param name="ignoreMenu">If true, the menu height isn't considered</param>
    ''' <returns>The point in pixels</returns>
    Friend Function ScaleCoordsToPixels(ByVal x As Single, ByVal y As Single, _
            Optional ByVal isSize As Boolean = False, _
            Optional ByVal ignoreMenu As Boolean = False) As System.Drawing.Point
        Dim intX As Integer = ToPixelsX(x, isSize)
        Dim intY As Integer = ToPixelsY(y, isSize, ignoreMenu)
        Return New System.Drawing.Point(intX, intY)
    End Function

    ''' <summary>
    ''' The ScaleX method converts a width from a scale mode to another
    ''' </summary>
    ''' <param name="width">The number of units to convert.</param>
    ''' <param name="fromScale">The scale mode to convert from.</param>
    ''' <param name="toScale">The scale mode to convert to.</param>
    Public Function ScaleX(ByVal width As Single, _
        Optional ByVal fromScale As Integer = -1, _
        Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        Return ScaleXY(width, fromScale, toScale, True)
    End Function

    ' Convert one coordinate from a scale mode to another
    Private Function ScaleXY(ByVal value As Single, _
            ByVal fromScale As Integer, ByVal toScale As Integer, ByVal xAxis As Boolean) As Single
        Return VB6Utils.ScaleXY(Me, DesignMode, ScaleMode, value, fromScale, toScale, xAxis)
    End Function

    ''' <summary>
    ''' The ScaleY method converts a height from a scale mode to another
    ''' </summary>
    ''' <param name="height">The number of units to convert</param>
    ''' <param name="fromScale">The scale mode to convert from.</param>
    ''' <param name="toScale">The scale mode to convert to.</param>
    Public Function ScaleY(ByVal height As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        Return ScaleXY(height, fromScale, toScale, False)
    End Function

    ' set the right BackColor as indicated by BackStyle
    Private Sub SetBackgroundColor()
        ' This runs only from the BackColor and BackStyle setters. A transparent control
        ' copies the parent's color at that moment and doesn't follow later changes to it.
        ' Without a parent, the control's own color is used.
        If BackStyle = VB6BackStyleConstants.Opaque OrElse MyBase.Parent Is Nothing Then
            ' use our own color
            MyBase.BackColor = _backColor
        Else
            ' use the same color of the parent
            MyBase.BackColor = MyBase.Parent.BackColor
        End If
    End Sub

    ' set the border style emulating the BorderStyle and Appearance VB6 properties
    Private Sub SetBorderStyle()
        ' VB6 FixedSingle maps to Fixed3D unless Appearance is Flat.
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        ElseIf Appearance = VB6AppearanceConstants.Flat Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Else
            ' 3D appearance
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        End If
    End Sub

    ' Set VB6Utils.EventSourceType to the proper value
    Private Sub SetEventSourceType(Optional ByVal useUserControlClass As Boolean = False)
        Dim evSourceType As Type = GetType(VB6UserControl)
        If useUserControlClass Then
            ' Use the type of the descendant UserControl
            evSourceType = Me.GetType()
            ' The loop climbs to the class that derives directly from VB6UserControl. For
            ' MyCtl inheriting BaseCtl, which inherits VB6UserControl, the source type is
            ' BaseCtl.
            Do Until evSourceType.BaseType Is GetType(VB6UserControl)
                evSourceType = evSourceType.BaseType
            Loop
        End If

        VB6Utils.EventSourceType = evSourceType
    End Sub

    ''' <summary>
    ''' The SetFocus method moves the focus to the control.
    ''' </summary>
    Public Sub SetFocus()
        Focus()
    End Sub

    ' Enable or disable redrawing of the surface (used by the Cls method)
    Private Sub SetRedrawFlag(ByVal value As Boolean)
        If Visible Then
            Dim valuePtr As IntPtr = If(value, New IntPtr(1), IntPtr.Zero)
            ' &HB = WM_SETREDRAW
            Dim m As Message = Message.Create(Handle, &HB, valuePtr, IntPtr.Zero)
            ' The message goes straight to MyBase.WndProc, so the message-dropping window in
            ' WndProc can't swallow it.
            MyBase.WndProc(m)
        End If
    End Sub

    ' Set the ScaleMode and, if necessary, related properties
    Private Sub SetUserScaleMode(Optional ByVal newScaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbUser)
        ' vbHimetric can't be set
        If newScaleMode = VBRUN.ScaleModeConstants.vbHimetric Then VB6Errors.InvalidPropertyValue(Nothing)
        ' set the scale mode now
        Dim oldScaleMode As VBRUN.ScaleModeConstants = ScaleMode
        _scaleMode = newScaleMode
        ' At design time only _scaleMode is stored; the origin and the ratios stay as they
        ' are.
        If Not VB6Utils.IsDesignMode AndAlso oldScaleMode <> newScaleMode Then
            ' During initialization the origin is kept, so serialized ScaleLeft and ScaleTop
            ' values survive a ScaleMode assignment that comes after them.
            If Not ObjectIsInitializing Then
                ' reset the origin
                _scaleLeft = 0
                _scaleTop = 0
            End If
            ' For vbUser the ratios keep their previous values until ScaleWidth or ScaleHeight
            ' is assigned, so coordinates stay in the old unit until then.
            If newScaleMode <> VBRUN.ScaleModeConstants.vbUser Then
                ' recalculate X and Y ratios
                _ratioX = VB6Utils.UnitToPixelRatio(newScaleMode, True)
                _ratioY = VB6Utils.UnitToPixelRatio(newScaleMode, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns whether the BackColor property should be persisted.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeBackColor() As Boolean
        Return Not _backColor.Equals(SystemColors.ButtonFace)
    End Function

    ' called by form designer to check whether to persist this property
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleHeight() As Boolean
        ' Sizes are persisted only for vbUser; every other mode derives them from the client
        ' size.
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleLeft() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser AndAlso ScaleLeft <> 0
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleTop() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser AndAlso ScaleTop <> 0
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleWidth() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser
    End Function

    ''' <summary>
    ''' Display the WhatsThis help for this control
    ''' </summary>
    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' Sets the width and height of the client area. 
    ''' </summary>
    ''' <param name="width">The new width, in the current scale.</param>
    ''' <param name="height">The new height, in the current scale.</param>
    Protected Sub Size6(ByVal width As Single, ByVal height As Single)
        width = ScaleX(width, ScaleMode, VBRUN.ScaleModeConstants.vbPixels)
        height = ScaleY(height, ScaleMode, VBRUN.ScaleModeConstants.vbPixels)
        ' Sets the client size; the outer size adds the border on top.
        MyBase.SetClientSizeCore(CInt(width), CInt(height))
    End Sub

    ''' <summary>
    ''' The TextHeight method returns the height of a text string as it would
    ''' be printed in the current font.
    ''' </summary>
    ''' <param name="text">The string whose height is being determined.</param>
    ''' <returns>The height of the text string, in the current scale.</returns>
    Public Function TextHeight(ByVal text As String) As Single Implements IVB6GraphicsSupport.TextHeight
        Dim gr As Graphics = AllocateGraphics()
        ' use PrintFont if any
        Dim workingFont As System.Drawing.Font = If(PrintFont IsNot Nothing, PrintFont, Font)
        Dim heightInPixels As Integer = VB6Utils.TextHeight(text, gr, workingFont)
        ReleaseGraphics(gr)
        Return FromPixelsY(heightInPixels, True)
    End Function

    ''' <summary>
    ''' The TextWidth method returns the width of a text string as it would
    ''' be printed in the current font.
    ''' </summary>
    ''' <param name="text">The string whose width is being determined.</param>
    ''' <returns>The width of the text string, in the current scale</returns>
    Public Function TextWidth(ByVal text As String) As Single Implements IVB6GraphicsSupport.TextWidth
        Dim gr As Graphics = AllocateGraphics()
        ' use PrintFont if any
        Dim workingFont As System.Drawing.Font = If(PrintFont IsNot Nothing, PrintFont, Font)
        Dim widthInPixels As Integer = VB6Utils.TextWidth(text, gr, workingFont)
        ReleaseGraphics(gr)
        Return FromPixelsX(widthInPixels, True)
    End Function

    ' convert a length in scale coords to pixels
    Friend Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer _
            Implements IVB6ControlContainer.ToPixelsX
        ' Positions are shifted by ScaleLeft; sizes are not. With ScaleLeft 100 and a ratio of
        ' 15, position 250 is pixel 10 while size 250 is 17 pixels.
        If Not isSize Then x -= ScaleLeft
        ' CInt rounds to the nearest integer, with ties going to even. At a ratio of 15, 1500
        ' gives 100, 22.5 gives 2 (from 1.5), and 37.5 also gives 2 (from 2.5).
        Return CInt(x / _ratioX)
    End Function

    ' convert a length in scale coords to pixels
    Friend Function ToPixelsY(ByVal y As Single, _
            Optional ByVal isSize As Boolean = False, _
            Optional ByVal ignoreMenu As Boolean = False) As Integer _
            Implements IVB6ControlContainer.ToPixelsY
        If Not isSize Then y -= ScaleTop
        Dim scaledY As Integer = CInt(y / _ratioY)
        ' Positions are pushed down by the main menu height. FromPixelsY subtracts it before
        ' scaling, so the two conversions are inverses of each other.
        If Not isSize AndAlso Not ignoreMenu Then scaledY += VB6Utils.GetMainMenuHeight(Me)
        Return scaledY
    End Function

    Public Sub UpdateDataSource()
        For Each ctrl As Object In Controls6
            UpdateDataSource(ctrl)
        Next
    End Sub

    ''' <summary>
    ''' Asks the data source associated with a bound control to update itself
    ''' with the control's values. 
    ''' </summary>
    Public Sub UpdateDataSource(ByVal ctrl As Object) Implements IVB6UserControl.UpdateDataSource
        Dim impl As IVB6BoundControl = TryCast(ctrl, IVB6BoundControl)
        ' Controls that aren't bound, or that have no resolved data source, are skipped.
        If Not impl Is Nothing AndAlso Not impl.RealDataSource Is Nothing Then
            impl.RealDataSource.UpdateDataSource(impl)
        End If
    End Sub

    ' the Initialize event
    Protected Overridable Sub UserControl_Initialize_VB6()
    End Sub

    ' the InitProperties event
    Protected Overridable Sub UserControl_InitProperties()
    End Sub

    ' the ReadProperties event
    Protected Overridable Sub UserControl_ReadProperties(ByRef PropBag As VB6PropertyBag)
    End Sub

    ' the Terminate event
    Protected Overridable Sub UserControl_Terminate_VB6()
    End Sub

    ' the WriteProperties event
    Protected Overridable Sub UserControl_WriteProperties(ByRef PropBag As VB6PropertyBag)
    End Sub

    ''' <summary>
    ''' Causes the container to validate its controls.
    ''' </summary>
    Public Sub ValidateControls()
        If Not MyBase.Validate() Then VB6Errors.InvalidPropertyValue(Nothing)
    End Sub

    ''' <summary>
    ''' Overrides the default WndProc method
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' &H128 = WM_UPDATEUISTATE, &H14 = WM_ERASEBKGND, &H21 = WM_MOUSEACTIVATE
        If Not AltKeyHasBeenProcessed AndAlso
            m.Msg = &H128 AndAlso Control.ModifierKeys = Keys.Alt Then
            ' ignore messages until WM_ERASEBKGND or within 3 seconds
            IgnoreUntilThisMsg = &H14
            ' WM_UPDATEUISTATE with Alt held opens a window in which every message is dropped
            ' until WM_ERASEBKGND arrives or three seconds pass, whichever comes first. The
            ' deadline keeps the control responsive if the erase message never comes.
            IgnoreUntilThisMsgTimeOut = Date.Now.AddSeconds(3)
            ' Nothing in this class clears AltKeyHasBeenProcessed. Unless a derived class
            ' resets it, the dropping window can open only on the first Alt-held
            ' WM_UPDATEUISTATE in the control's lifetime.
            AltKeyHasBeenProcessed = True
        Else
            If IgnoreUntilThisMsg <> 0 Then
                ' Any other message that arrives before the deadline is dropped. It reaches
                ' neither the base WndProc nor the WM_MOUSEACTIVATE handling below.
                If m.Msg <> IgnoreUntilThisMsg AndAlso Date.Now <= IgnoreUntilThisMsgTimeOut Then
                    ' ignore this message
                    Exit Sub
                End If
                ' the awaited message arrived or time expired
                IgnoreUntilThisMsg = 0
                ' The message that closes the window is dropped as well, whether it is the
                ' awaited WM_ERASEBKGND or the first message after the deadline. Normal
                ' processing resumes with the next message.
                Exit Sub
            End If
            If m.Msg = &H14 Then
                Dim parentForm As VB6Form = TryCast(Parent, VB6Form)
                ' When the parent VB6Form asks its children to ignore WM_ERASEBKGND, the
                ' background is not erased. Whatever was on screen stays until the next paint.
                If Not parentForm Is Nothing AndAlso parentForm.ChildrenMustIgnoreEraseBackground Then
                    ' ignore erase background to avoid paint problems
                    Exit Sub
                End If
            End If
        End If
        MyBase.WndProc(m)

        ' simulate the VB6 behaviour where the focus is moved to the
        ' first available control after the usercontrol has been clicked
        If m.Msg = &H21 Then
            ' This runs after the base WndProc, so the activation has already been processed
            ' before focus is moved to a child.
            ProcessMouseActivate()
        End If
    End Sub

    ''' <summary>
    ''' The ZOrder method brings the control to the front or sends it to the back.
    ''' </summary>
    ''' <param name="position">0-vbBringToFront or 1-vbSendToBack.</param>
    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Gets or sets the accept button
    ''' </summary>
    <DefaultValue(GetType(IButtonControl), Nothing)> _
    Public Property AcceptButton() As IButtonControl Implements IVB6UserControl.AcceptButton
        Get
            Return _acceptButton
        End Get
        Set(ByVal value As IButtonControl)
            ' at runtime, propagate the setting to the parent
            If Not VB6Utils.IsDesignMode Then
                If TypeOf Parent Is VB6Form Then
                    Dim parentForm As VB6Form = DirectCast(Parent, VB6Form)
                    ' The parent's button changes when a new button is set. When clearing, it
                    ' changes only if the parent still holds this control's previous button or
                    ' this control itself. Clearing never removes a button the parent chose
                    ' for other controls.
                    If value IsNot Nothing OrElse parentForm.AcceptButton Is _acceptButton OrElse parentForm.AcceptButton Is Me Then
                        parentForm.AcceptButton = value
                    End If
                ElseIf TypeOf Parent Is VB6UserControl Then
                    Dim cont As VB6UserControl = DirectCast(Parent, VB6UserControl)
                    If value IsNot Nothing OrElse cont.AcceptButton Is _acceptButton OrElse cont.AcceptButton Is Me Then
                        cont.AcceptButton = value
                    End If
                End If
            End If

            ' The value is stored after propagation because the check above compares the
            ' parent's button with the previous value.
            _acceptButton = value
        End Set
    End Property

    <Obsolete("A propriedade AccessKeys não é suportada. Esta propriedade não afeta o como as teclas de atalhos são tratadas.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AccessKeys)> _
    Protected Property AccessKeys() As String
        Get
            Return _AccessKeys
        End Get
        Set(ByVal value As String)
            _AccessKeys = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property ActiveControl() As Object
        Get
            ' return the active control within this container
            Return MyBase.ActiveControl
        End Get
    End Property

    <DefaultValue(VBRUN.AlignConstants.vbAlignNone)> _
    Public Property Align() As VBRUN.AlignConstants
        Get
            Return VB6Utils.AlignGet(Me)
        End Get
        Set(ByVal value As VBRUN.AlignConstants)
            VB6Utils.AlignSet(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Access the container's ambient properties
    ''' </summary>
    Protected ReadOnly Property Ambient() As VB6AmbientProperties
        Get
            Return _ambientProps
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Appearance() As VB6AppearanceConstants
        Get
            Return _appearance
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If _appearance <> value Then
                _appearance = value
                SetBorderStyle()
            End If
        End Set
    End Property

    <Category("Behavior"), DefaultValue(False)> _
    Public Property AutoRedraw() As Boolean Implements IVB6UserControl.AutoRedraw
        Get
            Return _AutoRedraw
        End Get
        Set(ByVal value As Boolean)
            _AutoRedraw = value
        End Set
    End Property

    Protected Property AutoScaleFactorHeight() As Single
        Get
            Return _AutoScaleFactorHeight
        End Get
        Set(ByVal value As Single)
            _AutoScaleFactorHeight = value
        End Set
    End Property

    Protected Property AutoScaleFactorWidth() As Single
        Get
            Return _AutoScaleFactorWidth
        End Get
        Set(ByVal value As Single)
            _AutoScaleFactorWidth = value
        End Set
    End Property

    Public Overrides Property BackColor() As Color Implements IVB6GraphicsSupport.BackColor
        Get
            Return _backColor
        End Get
        Set(ByVal value As Color)
            ' store the color and apply it; clear the surface at runtime
            _backColor = value
            SetBackgroundColor()
            ' Cls is skipped at design time and during initialization, so colors assigned by
            ' the designer only set the value.
            If Not VB6Utils.IsDesignMode AndAlso Not ObjectIsInitializing Then
                Cls()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the background image layout as defined in the ImageLayout enumeration.
    ''' </summary>
    <DefaultValue(ImageLayout.None)> _
    Public Shadows Property BackgroundImageLayout() As ImageLayout
        Get
            Return _backgroundImageLayout
        End Get
        Set(ByVal value As ImageLayout)
            _backgroundImageLayout = value
            RenderPicture()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(VB6BackStyleConstants.Opaque), Localizable(True), _
    RefreshProperties(System.ComponentModel.RefreshProperties.All)> _
    Public Property BackStyle() As VB6BackStyleConstants
        Get
            Return _backStyle
        End Get
        Set(ByVal value As VB6BackStyleConstants)
            _backStyle = value
            SetBackgroundColor()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(VB6BorderStyleConstants.FixedSingle), Localizable(True)> _
    Public Shadows Property BorderStyle() As VB6BorderStyleConstants
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As VB6BorderStyleConstants)
            If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If _borderStyle <> value Then
                _borderStyle = value
                SetBorderStyle()
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property BoundControls() As List(Of IVB6BoundControl) Implements IVB6UserControl.BoundControls
        Get
            Return _boundControls
        End Get
    End Property

    <DefaultValue(GetType(IButtonControl), Nothing)> _
    Public Property CancelButton() As IButtonControl Implements IVB6UserControl.CancelButton
        Get
            Return _cancelButton
        End Get
        Set(ByVal value As IButtonControl)
            ' at runtime, propagate the setting to the parent
            If Not VB6Utils.IsDesignMode Then
                If TypeOf Parent Is VB6Form Then
                    Dim parentForm As VB6Form = DirectCast(Parent, VB6Form)
                    If value IsNot Nothing OrElse parentForm.CancelButton Is _cancelButton OrElse parentForm.CancelButton Is Me Then
                        parentForm.CancelButton = value
                    End If
                ElseIf TypeOf Parent Is VB6UserControl Then
                    Dim cont As VB6UserControl = DirectCast(Parent, VB6UserControl)
                    If value IsNot Nothing OrElse cont.CancelButton Is _cancelButton OrElse cont.CancelButton Is Me Then
                        cont.CancelButton = value
                    End If
                End If
            End If

            ' Stored after propagation for the same reason as AcceptButton.
            _cancelButton = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade ClipBehavior não é suportada e sempre retorna 0-None. Atribuir um valor diferente de zero dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_ClipBehavior)> _
    Public Property ClipBehavior() As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            If value <> 0 Then
                VB6Errors.UnsupportedMember(Me, "A propriedade ClipBehavior não é suportada e sempre retorna 0-None. Atribuir um valor diferente de zero dispara uma exceção.")
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.ClipControls)> _
    Public Property ClipControls() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' only False is allowed
            If value Then VB6Errors.UnsupportedMember(Me, _
                "A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção.")
        End Set
    End Property

    ''' <summary>
    ''' Gets the collection of all components on the UserControl.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Components6() As List(Of Component) Implements IVB6ComponentContainer.Components6
        Get
            Return _components6
        End Get
    End Property

    ''' <summary>
    ''' Gets the collection of contained components.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ComponentsNET() As System.ComponentModel.IContainer
        Get
            Return components
        End Get
    End Property

    ''' <summary>
    ''' Gets the collection of contained components.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ContainedComponents() As IContainer Implements IVB6ComponentContainer.ComponentsNET
        Get
            Return components
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade ContainedControls não é suportada e sempre retorna os controles na coleção Controls6.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_ContainedControls)> _
    Protected ReadOnly Property ContainedControls() As VB6ContainedControls
        Get
            Return New VB6ContainedControls(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' The handle of the container
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Protected ReadOnly Property ContainerHWnd() As Integer
        Get
            ' The container must be a Control; otherwise the cast fails.
            Return CType(Container, Control).Handle.ToInt32()
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Controls6() As VB6ControlCollection Implements IVB6ComponentContainer.Controls6
        Get
            Return New VB6ControlCollection(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Count() As Short
        Get
            Return CShort(Controls6.Count)
        End Get
    End Property

    ''' <summary>
    ''' Return or set the horizontal coordinate for the next drawing method.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CurrentX() As Single Implements IVB6GraphicsSupport.CurrentX
        Get
            Return _CurrentX
        End Get
        Set(ByVal value As Single)
            _CurrentX = value
        End Set
    End Property

    ''' <summary>
    ''' Return or set the vertical coordinate for the next drawing method.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CurrentY() As Single Implements IVB6GraphicsSupport.CurrentY
        Get
            Return _CurrentY
        End Get
        Set(ByVal value As Single)
            _CurrentY = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade DataMembers não é suportada e sempre retorna Nothing.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_DataMembers)> _
    Protected ReadOnly Property DataMembers() As Object
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' gets or sets whether Resize event can be raised at design-time or not
    ''' </summary>
    Protected Property DesignTimeResize() As Boolean
        Get
            Return _DesignTimeResize
        End Get
        Set(ByVal value As Boolean)
            _DesignTimeResize = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(False)> _
    Public Shadows Property DoubleBuffered() As Boolean
        Get
            Return MyBase.DoubleBuffered
        End Get
        Set(ByVal value As Boolean)
            MyBase.DoubleBuffered = value
        End Set
    End Property

    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(ByVal value As Bitmap)
            _DragIcon = value
        End Set
    End Property

    ''' <summary>
    ''' Return or set a value that determines whether manual or automatic drag mode is
    ''' used for a control.
    ''' </summary>
    <DefaultValue(VBRUN.DragModeConstants.vbManual)> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' If currently automatic, remove the MouseMove handler from all controls
            If _dragMode = VBRUN.DragModeConstants.vbAutomatic Then
                ' Handlers are removed before SetDragMode, so staying in automatic mode
                ' doesn't attach a second handler.
                For Each ctrlObj As Object In Controls6
                    If TypeOf ctrlObj Is Control Then
                        RemoveHandler DirectCast(ctrlObj, Control).MouseMove, _
                            AddressOf Control_MouseMoveDD
                    End If
                Next
            End If

            ' _dragMode is read again after this call, so handlers are added according to the
            ' value it holds once SetDragMode returns.
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)

            ' In automatic mode, add a MouseMove handler to each child control
            If _dragMode = VBRUN.DragModeConstants.vbAutomatic Then
                For Each ctrlObj As Object In Controls6
                    If TypeOf ctrlObj Is Control Then
                        AddHandler DirectCast(ctrlObj, Control).MouseMove, _
                            AddressOf Control_MouseMoveDD
                    End If
                Next
            End If
        End Set
    End Property

    <DefaultValue(VBRUN.DrawModeConstants.vbCopyPen)> _
    <VB6Annotation(WarningID:=VB6WarningID.DrawMode)> _
    Public Property DrawMode() As VBRUN.DrawModeConstants Implements IVB6GraphicsSupport.DrawMode
        Get
            Return _DrawMode
        End Get
        Set(ByVal value As VBRUN.DrawModeConstants)
            _DrawMode = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(VBRUN.DrawStyleConstants.vbSolid)> _
    Public Property DrawStyle() As VBRUN.DrawStyleConstants Implements IVB6GraphicsSupport.DrawStyle
        Get
            Return _DrawStyle
        End Get
        Set(ByVal value As VBRUN.DrawStyleConstants)
            _DrawStyle = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(1S)> _
    Public Property DrawWidth() As Short Implements IVB6GraphicsSupport.DrawWidth
        Get
            Return _drawWidth
        End Get
        Set(ByVal value As Short)
            If value < 1 Then VB6Errors.InvalidPropertyValue(Nothing)
            _drawWidth = value
        End Set
    End Property

    Protected ReadOnly Property EventsFrozen() As Boolean
        Get
            Return EventsAreDisabled()
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_Extender)> _
    Public ReadOnly Property Extender() As Object
        Get
            Return Me
        End Get
    End Property

    <Category("Behavior"), DefaultValue(GetType(Color), "Black")> _
    Public Property FillColor() As Color Implements IVB6GraphicsSupport.FillColor
        Get
            Return _FillColor
        End Get
        Set(ByVal value As Color)
            _FillColor = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(VBRUN.FillStyleConstants.vbFSTransparent)> _
    Public Property FillStyle() As VBRUN.FillStyleConstants Implements IVB6GraphicsSupport.FillStyle
        Get
            Return _FillStyle
        End Get
        Set(ByVal value As VBRUN.FillStyleConstants)
            _FillStyle = value
        End Set
    End Property

    Public Overrides Property Font() As System.Drawing.Font Implements IVB6GraphicsSupport.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            MyBase.Font = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontName() As String
        Get
            Return Me.Font.Name
        End Get
        Set(ByVal value As String)
            If value <> Me.FontName Then Me.Font = New System.Drawing.Font(value, Me.Font.Size, Me.Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontSize() As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal value As Single)
            If value <> Me.FontSize Then Font = New System.Drawing.Font(Font.Name, value, Font.Style)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontStrikethru() As Boolean
        Get
            Return Me.Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade FontTransparent não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.FontTransparent)> _
    Public Property FontTransparent() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            If Not value Then VB6Errors.UnsupportedMember(Me, _
                "A propriedade FontTransparent não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção.")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontUnderline() As Boolean
        Get
            Return Me.Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    ' The ForeColor is used as the default color by the drawing methods
    Public Overrides Property ForeColor() As Color Implements IVB6GraphicsSupport.ForeColor
        Get
            Return _foreColor
        End Get
        Set(ByVal value As Color)
            _foreColor = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade HasDC não é suportada e sempre retorna False.")> _
    <VB6Annotation(WarningID:=VB6WarningID.HasDC)> _
    Public ReadOnly Property HasDC() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns a device context (DC) for the object 
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.hDC)> _
    Public ReadOnly Property hDC() As Integer
        Get
            ' The HDC is taken once and stays held on _hDCGraphics until ReleaseHdc. In the
            ' meantime, code that needs that Graphics has to release and reacquire the HDC, as
            ' Point and RenderAutoRedrawGraphics do.
            If _hDC = 0 Then
                _hDCGraphics = AllocateGraphics()
                _hDC = _hDCGraphics.GetHdc().ToInt32()
            End If
            Return _hDC
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property HeightTwips() As Single
        Get
            Return MyBase.Height * VB6Methods.Screen6.TwipsPerPixelY
        End Get
        Set(ByVal value As Single)
            ' The result is rounded to whole pixels. At 15 twips per pixel, 1000 twips becomes
            ' 67 pixels and reads back as 1005.
            MyBase.Height = CInt(value / VB6Methods.Screen6.TwipsPerPixelY)
        End Set
    End Property

    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal value As Integer)
            _HelpContextID = value
        End Set
    End Property

    <Obsolete("A propriedade HitBehavior não é suportada e sempre retorna 1-UseRegion. Atribuir um valor diferente dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_HitBehavior)> _
    Protected Property HitBehavior() As Integer
        Get
            Return 1 ' vbHitResultHitUseRegion
        End Get
        Set(ByVal value As Integer)
            If value <> 1 Then
                VB6Errors.UnsupportedMember(Me, _
                    "A propriedade HitBehavior não é suportada e sempre retorna 1-UseRegion. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Obsolete("A propriedade HyperLink não é suportada e sempre retorna Nothing.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_HyperLink)> _
    Protected ReadOnly Property HyperLink() As VB6Hyperlink
        Get
            Return Nothing
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Image() As System.Drawing.Image Implements IVB6GraphicsSupport.Image
        Get
            ' temporarily switch to AutoRedraw mode
            Dim autoredrawSave As Boolean = AutoRedraw
            ' AutoRedraw is forced on only so that, at run time, AllocateGraphics returns the
            ' persistent buffer and creates it if needed. The buffer stays allocated after the
            ' original value is restored.
            AutoRedraw = True
            ' allocate the graphics surface 
            Dim gr As Graphics = AllocateGraphics()
            ' draw on a bitmap
            Dim bmp As New Bitmap(AutoRedrawRect.Width, AutoRedrawRect.Height, gr)
            Using gr2 As Graphics = Graphics.FromImage(bmp)
                ' copy to the destination bitmap
                APIWrappers.CopyGraphics(gr, gr2, AutoRedrawRect)
            End Using
            ' restore the original state
            AutoRedraw = autoredrawSave
            ' Each read creates a new bitmap, and the caller owns it.
            Return bmp
        End Get
    End Property

    ''' <summary>
    ''' Return the control's index within the control array
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DefaultValue(False)> _
    Public Property InvisibleAtRuntime() As Boolean
        Get
            Return _InvisibleAtRuntime
        End Get
        Set(ByVal value As Boolean)
            _InvisibleAtRuntime = value
        End Set
    End Property

    ''' <summary>
    ''' Sets or returns a value that determines whether the usercontrol receives
    ''' the keyboard events of its child controls.
    ''' </summary>
    <Category("Behavior"), DefaultValue(False)> _
    Public Property KeyPreview() As Boolean
        Get
            Return _keyPreview
        End Get
        Set(ByVal value As Boolean)
            If _keyPreview <> value Then
                ' During initialization only the flag changes; EndInit registers the handlers
                ' afterwards.
                _keyPreview = value
                ' add or remove keyboard handler from each control in the collection
                If Not ObjectIsInitializing Then RegisterAllKeyboardControls(value)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    Friend Property LightweightControls() As List(Of VB6LightweightControl) Implements IVB6ComponentContainer.LightweightControls
        Get
            ' Built on first read and then kept. This class replaces it only through the
            ' setter.
            If _lightweightControls Is Nothing Then
                _lightweightControls = VB6Utils.GetLightweightControls(Me)
            End If
            Return _lightweightControls
        End Get
        Set(ByVal value As List(Of VB6LightweightControl))
            _lightweightControls = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade MaskColor não é suportada e sempre retorna 0-Black. Atribuir um valor diferente dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_MaskColor)> _
    Public Property MaskColor() As Color
        Get
            Return Color.Black
        End Get
        Set(ByVal value As Color)
            If Not value.Equals(Color.Black) Then VB6Errors.UnsupportedMember(Me, _
                "A propriedade MaskColor não é suportada e sempre retorna 0-Black. Atribuir um valor diferente dispara uma exceção.")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade MaskPicture não é suportada e sempre retorna Nothing. Atribuir um valor diferente dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_MaskPicture)> _
    Public Property MaskPicture() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, _
                "A propriedade MaskPicture não é suportada e sempre retorna Nothing. Atribuir um valor diferente dispara uma exceção.")
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property MouseIcon() As Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As Icon)
            ' The cursor is applied with the current MousePointer before the field is updated.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(VBRUN.MousePointerConstants.vbDefault)> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As UserControl
        Get
            Return Me
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle.")> _
    <VB6Annotation(WarningID:=VB6WarningID.Object)> _
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ObjectIsInitializing() As Boolean Implements IVB6UserControl.ObjectIsInitializing
        Get
            Return _ObjectIsInitializing
        End Get
        Set(ByVal value As Boolean)
            _ObjectIsInitializing = value
        End Set
    End Property

    ''' <summary>
    ''' Specifies whether the control can be the target of an OLE drag-and-drop
    ''' </summary>
    <Category("Behavior"), DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' At design time only the value is stored, and AllowDrop isn't touched.
            If Not VB6Utils.IsDesignMode Then AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade Palette não é suportada. Atribuir um valor diferente de Nothing dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.Palette)> _
    Public Property Palette() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, _
                "A propriedade Palette não é suportada. Atribuir um valor diferente de Nothing dispara uma exceção.")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade PaletteMode não é suportada. Atribuir um valor diferente de zero dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.PaletteMode)> _
    Public Property PaletteMode() As VBRUN.PaletteModeConstants
        Get
            Return VBRUN.PaletteModeConstants.vbPaletteModeHalftone
        End Get
        Set(ByVal value As VBRUN.PaletteModeConstants)
            If value <> VBRUN.PaletteModeConstants.vbPaletteModeHalftone Then VB6Errors.UnsupportedMember(Me, _
                "A propriedade PaletteMode não é suportada. Atribuir um valor diferente de zero dispara uma exceção.")
        End Set
    End Property

    ''' <summary>
    ''' Return the Parent of this control.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Protected ReadOnly Property ParentControls() As VB6ParentControls
        Get
            Return New VB6ParentControls(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray2, -1, -1)> _
    Public Property Picture() As System.Drawing.Image Implements IVB6GraphicsSupport.Picture
        Get
            Return BackgroundImage
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' Reset before ClearGraphics. The Refresh inside ClearGraphics may run OnPaint
            ' synchronously and set the flag, in which case the Invalidate below is skipped.
            _paintEventFired = False
            BackgroundImage = value
            ' reset the client area (also to remove previous graphical artifacts)
            ClearGraphics(False)
            ' avoid an extra repaint if a Paint event already occurred
            If Not _paintEventFired Then
                InvalidateMe()
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property PrintFont() As System.Drawing.Font
        Get
            ' return the default Font if PrintFont isn't specified
            Return If(_printFont Is Nothing, Font, _printFont)
        End Get
        Set(ByVal value As System.Drawing.Font)
            ' Assigning the control's own Font stores Nothing, so PrintFont keeps following
            ' Font after later Font changes.
            If _printFont IsNot value Then
                ' release existing PrintFont object
                VB6SpecialMethods.SetNothing6(_printFont)
                ' and then assign the new object only if it differs from the default object
                _printFont = If(value IsNot Font, value, Nothing)
            End If
        End Set
    End Property

    <Obsolete("A propriedade PropertyPages não é suportada e não faz nada.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_PropertyPages)> _
    Protected Default Property PropertyPages(ByVal index As Integer) As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    <Browsable(True), Category("Appearance"), DefaultValue(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Localizable(True)> _
    Public Shadows Property RightToLeft() As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the height of the client area in the current scale. 
    ''' </summary>
    <Category("Scale")> _
    Public Property ScaleHeight() As Single
        Get
            ' The height is recomputed from the ratio on every read, so it follows the client
            ' size: 200 pixels at a ratio of 15 read as 3000.
            Return Me.ClientRectangle.Height * _ratioY
        End Get
        Set(ByVal value As Single)
            ' Assigning the current value does nothing, so it neither switches to vbUser nor
            ' resets the origin.
            If value <> Me.ScaleHeight Then
                ' switch to a user-defined scale
                SetUserScaleMode(VBRUN.ScaleModeConstants.vbUser)
                ' The ratio maps the whole client height to the value: 1000 over 200 pixels
                ' gives 5 units per pixel. A negative value gives a negative ratio, so y grows
                ' upward on screen.
                _ratioY = value / Me.ClientRectangle.Height
                ' save for future use
                _saveScaleHeight = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the horizontal coordinate of the left edge. 
    ''' </summary>
    <Category("Scale"), DefaultValue(0!)> _
    Public Property ScaleLeft() As Single
        Get
            Return _scaleLeft
        End Get
        Set(ByVal value As Single)
            ' The mode switch comes before the field is written because SetUserScaleMode may
            ' reset the origin to 0 when the mode changes.
            If value <> Me.ScaleLeft Then
                ' switch to a user-defined scale
                SetUserScaleMode(VBRUN.ScaleModeConstants.vbUser)
                _scaleLeft = value
            End If
        End Set
    End Property

    <Category("Scale"), DefaultValue(VBRUN.ScaleModeConstants.vbTwips)> _
    Public Property ScaleMode() As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return _scaleMode
        End Get
        Set(ByVal value As VBRUN.ScaleModeConstants)
            SetUserScaleMode(value)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the vertical coordinate of the top edge. 
    ''' </summary>
    <Category("Scale"), DefaultValue(0!)> _
    Public Property ScaleTop() As Single
        Get
            Return _scaleTop
        End Get
        Set(ByVal value As Single)
            If value <> ScaleTop Then
                ' switch to a user-defined scale
                SetUserScaleMode(VBRUN.ScaleModeConstants.vbUser)
                _scaleTop = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the width of the client area in the current scale.
    ''' </summary>
    <Category("Scale")> _
    Public Property ScaleWidth() As Single
        Get
            Return Me.ClientRectangle.Width * _ratioX
        End Get
        Set(ByVal value As Single)
            If value <> Me.ScaleWidth Then
                ' switch to a user-defined scale
                SetUserScaleMode(VBRUN.ScaleModeConstants.vbUser)
                ' Same mapping as ScaleHeight. Example: 1000 over 400 pixels gives 2.5 units
                ' per pixel.
                _ratioX = value / Me.ClientRectangle.Width
                ' save for future use
                _saveScaleWidth = value
            End If
        End Set
    End Property

    Private ReadOnly Property IVB6ComponentContainer_TooltipControl() As System.Windows.Forms.ToolTip Implements IVB6ComponentContainer.TooltipControl
        Get
            Return ToolTip1
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    ' The list of transparent child controls (VB6Label and VB6Image); the list
    ' is computed once and reset when such a control is added or removed
    Protected Friend Property TransparentControls() As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
        Get
            Return VB6Utils.GetTransparentControls(_transparentControls, Me.Controls)
        End Get
        Set(ByVal value As List(Of IVB6TransparentControl))
            _transparentControls = value
        End Set
    End Property

    <Category("Appearance"), DefaultValue(True), Localizable(True)> _
    Public Shadows Property Visible() As Boolean
        Get
            CheckVisibleIsSupported()
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            CheckVisibleIsSupported()
            MyBase.Visible = value
        End Set
    End Property

    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property WidthTwips() As Single
        Get
            Return MyBase.Width * VB6Methods.Screen6.TwipsPerPixelX
        End Get
        Set(ByVal value As Single)
            ' Rounded to whole pixels, the same way as HeightTwips.
            MyBase.Width = CInt(value / VB6Methods.Screen6.TwipsPerPixelX)
        End Set
    End Property

#End Region

End Class
