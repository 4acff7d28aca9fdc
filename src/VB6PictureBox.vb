Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing.Imaging
Imports System.Security.Permissions
Imports VBLibrary.Events

''' <summary>
''' Picture box that hosts child controls and implements the VB6 graphics methods in a
''' user-definable coordinate scale. Output goes to one of three surfaces, chosen by
''' AllocateGraphics: the persistent AutoRedraw buffer, a temporary buffer that lives for one Paint
''' dispatch, or a Graphics created on the window. A scale coordinate maps to pixels as (value -
''' ScaleLeft) / _ratioX on X, and likewise on Y with ScaleTop, _ratioY and the main menu height.
''' </summary>
<ComponentModel.DefaultEvent("Click")>
<ComponentModel.Designer("System.Windows.Forms.Design.ParentControlDesigner, System.Design", GetType(ComponentModel.Design.IDesigner))>
<Drawing.ToolboxBitmap(GetType(PictureBox))>
<ToolboxItem(True)>
<VB6Object("VB.PictureBox", DefaultMember:="Picture", DefaultPropertyValues:="BorderStyle=1,BackgroundImageLayout=0,AutoScaleMode=0,BackColor=&H8000000F")>
Public Class VB6PictureBox : Inherits UserControl : Implements IVB6Control, IVB6BoundControl, IVB6ControlContainer, IVB6DragDropSource, IClassicDragDrop, ISupportInitialize, IVB6GraphicsSupport

    'VB6 FEATURE NOTE: PictureBox is one of the few container controls, along
    '   with Form, Shape and Line. Controls can be dragged and dropped into a
    '   PictureBox at designtime. Currently, the point where the control has
    '   been dropped into the container is its top left corner. In VB6, controls
    '   are positioned in the container client area relative to the point
    '   where the click event occurs. The control is placed so that the mouse
    '   cursor is in the middle of it and is aligned to the client area grid.
    '
    'UNSUPPORTED VB6 FEATURE: HasDC property is not supported and always returns False
    'UNSUPPORTED VB6 FEATURE: FontTransparent property is not supported and always returns True
    'UNSUPPORTED VB6 FEATURE: ClipControls property is not supported. Setting it to True throws.

    'NOTE: in VB6 the Border style is set automatically to 1 Fixed Single if an
    '   icon is assigned.
    'VB6 FEATURE: the VB6 PictureBox can be sized by the user (
    '   like an image control). But if you instead size it by code
    '   using Me.Width = X and Me.Height = Y, VB6 behaviour breaks
    '   because those properties affect the system ScaleX/Y properties
    '   that totally shift the Pset/Line/etc. coordinate system,
    '   and the provided X/Y coordinates for those functions become
    '   too big relative to the box content and this prompts a
    '   clip graphic situation. Since I can't model DPI readjustments api,
    '   I'll have to live with the fact that this happens in .NET

    Public Shadows Event Change As VB6EventHandler
    Public Shadows Event Click As VB6EventHandler
    Public Shadows Event DblClick As VB6EventHandler
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Shadows Event GotFocus As VB6EventHandler
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Public Shadows Event LinkClose As VB6EventHandler
    <Obsolete("O evento LinkError não é suportado e nunca é disparado.")> _
    <VB6Annotation(WarningID:=VB6WarningID.LinkError)> _
    Public Shadows Event LinkError As VB6ByrefShortEventHandler
    Public Shadows Event LinkNotify As VB6EventHandler
    Public Shadows Event LinkOpen As VB6ByrefShortEventHandler
    Public Shadows Event LostFocus As VB6EventHandler
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler
    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Shadows Event Paint As VB6EventHandler
    Public Shadows Event Resize As VB6EventHandler
    Public Shadows Event Validate As VB6CancelEventHandler

#Region "Fields"
    Private _DragIcon As Bitmap
    Private _DrawMode As VBRUN.DrawModeConstants = VBRUN.DrawModeConstants.vbCopyPen
    Private _DrawStyle As VBRUN.DrawStyleConstants
    Private _FillColor As Color = Color.Black
    Private _FillStyle As VBRUN.FillStyleConstants = VBRUN.FillStyleConstants.vbFSTransparent
    Private _HelpContextID As Integer
    Private _WhatsThisHelpID As Integer

    'double buffer
    Private _doubleBufferContext As BufferedGraphicsContext
    Private _doubleBufferGraphics As BufferedGraphics
    Private _doubleBufferRect As Rectangle

    ''' <summary>
    ''' True only while OnPaint dispatches the Paint event, so graphics calls made by the handler do
    ''' not invalidate the control and trigger another paint.
    ''' </summary>
    Private _ignoreInvalidate As Boolean

    'fields for VB6 properties
    Private _appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    Private _autoSize As Boolean
    Private _backgroundImageLayout As System.Windows.Forms.ImageLayout = ImageLayout.None
    Private _borderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
    Private _dataField As String = ""
    Private _dataFormat As VB6StdDataFormat
    Private _dataFormatValues As String = ""
    Private _dataMember As String = ""
    Private _dataSource As Object
    Private _dragMode As VBRUN.DragModeConstants
    Private _drawWidth As Short = 1
    Private _foreColor As Color = MyBase.ForeColor
    ''' <summary>
    ''' Zero means no device context has been handed out. While it is nonzero, _hDCGraphics holds
    ''' the HDC.
    ''' </summary>
    Private _hDC As Integer
    Private _hDCGraphics As Graphics
    Private _oleDragMode As VBRUN.OLEDragConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _mouseIcon As Icon
    Private _mousePointer As VBRUN.MousePointerConstants
    Private _printFont As Font

    'execution-dependent internal fields
    Private _CurrentX As Single
    Private _CurrentY As Single
    Private _DataChanged As Boolean
    ''' <summary>
    ''' Set by OnPaint after it dispatches Paint. The Picture setter clears it and reads it back to
    ''' learn whether a repaint already happened.
    ''' </summary>
    Private _paintEventFired As Boolean
    Private _RealDataSource As IVB6DataSource
    Private _scaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbTwips
    ''' <summary>
    ''' Scale units per pixel on each axis. They start at twips per pixel because the default
    ''' ScaleMode is vbTwips. A negative ratio, coming from a negative ScaleWidth or ScaleHeight,
    ''' flips that axis.
    ''' </summary>
    Private _ratioX As Single = SupportMethods.TwipsPerPixelX()
    Private _ratioY As Single = SupportMethods.TwipsPerPixelY()
    ''' <summary>
    ''' Single.MinValue means the scale size was never assigned. The ScaleWidth and ScaleHeight
    ''' setters record their value here so that OnResize can reapply it while the control is
    ''' initializing.
    ''' </summary>
    Private _saveScaleHeight As Single = Single.MinValue
    Private _saveScaleWidth As Single = Single.MinValue
    Private _scaleLeft As Single
    Private _scaleTop As Single
    Private _transparentControls As List(Of IVB6TransparentControl)
    Private _useDoubleBufferGraphics As Boolean
    Private _AutoRedraw As Boolean


    'fields for Form's emulation of DoEvents timing when Alt key is pressed
    Protected AltKeyHasBeenProcessed As Boolean
    Private _ddeHelper As DDEHelper
    Protected AutoRedrawContext As BufferedGraphicsContext
    Protected AutoRedrawGraphics As BufferedGraphics
    Protected AutoRedrawRect As Rectangle
    Protected IgnoreNextPaintEvent As Boolean
    ''' <summary>
    ''' Zero means not waiting. Otherwise it holds the message number WndProc waits for before
    ''' passing messages on again.
    ''' </summary>
    Protected IgnoreUntilThisMsg As Integer
    Protected IgnoreUntilThisMsgTimeOut As Date
    Protected MouseDownPosition As Point
    Protected MouseDownTime As Date

#End Region

    ''' <summary>
    ''' Returns the surface the graphics methods draw on. Precedence is the AutoRedraw buffer at run
    ''' time, then a caller-supplied Graphics, then the per-Paint double buffer, then a new window
    ''' Graphics. Every result must go back through ReleaseGraphics.
    ''' </summary>
    Protected Function AllocateGraphics(Optional defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        If Not VB6Utils.IsDesignMode AndAlso AutoRedraw Then
            'when AutoRedraw is True, allocate an in-memory Bitmap through 
            '   the AutoRedrawContext buffered graphics context
            If AutoRedrawContext Is Nothing Then AutoRedrawContext = New BufferedGraphicsContext
            ' The buffer is created once and kept across calls. OnResize replaces it, and
            ' RenderPicture or Dispose discard it. It starts filled with BackColor and, if one is
            ' set, the picture.
            If AutoRedrawGraphics Is Nothing Then
                'calculate the backbuffer size. Can't use ClientSize 
                '   because that property is not updated until Resize event fires
                Dim bordersize As Size = GetBorderSize()
                AutoRedrawRect = New Rectangle(0, 0, MyBase.Width - bordersize.Width, MyBase.Height - bordersize.Height)
                'create the backbuffer
                AutoRedrawGraphics = AutoRedrawContext.Allocate(CreateGraphics, AutoRedrawRect)
                'remember to clear it at creation
                AutoRedrawGraphics.Graphics.Clear(BackColor)
                'and also auto-render current picture if any
                If Picture IsNot Nothing Then DrawPicture(AutoRedrawGraphics.Graphics)
            End If
            Return AutoRedrawGraphics.Graphics
        ElseIf defaultGraphics IsNot Nothing Then
            Return defaultGraphics
        ElseIf _useDoubleBufferGraphics Then
            Return GetDoubleBufferGraphics()
        Else
            Return CreateGraphics()
        End If
    End Function

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Circle(options As VBRUN.GraphicsOptions, x As Single, y As Single, radius As Single, _
        Optional color As Object = Nothing, Optional arcStart As Double = 0, _
        Optional arcEnd As Double = 2 * Math.PI, Optional aspect As Single = 1) Implements IVB6GraphicsSupport.Circle
        'validate args
        If color Is Nothing Then color = ForeColor

        ' Step makes the centre relative to the current point: CurrentX 100 and x 20 put the
        ' centre at 120.
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            x += CurrentX
            y += CurrentY
        End If

        'calculate an ellipse horizontal and vertical radius
        Dim radiusx As Single = radius
        Dim radiusy As Single = radius
        ' Aspect below 1 shrinks the vertical radius and aspect above 1 shrinks the horizontal
        ' one, so the radius argument is always the larger semi-axis. With radius 100, aspect 0.5
        ' gives 100 by 50 and aspect 2 gives 50 by 100.
        If aspect < 1 Then
            radiusy *= aspect
        ElseIf aspect > 1 Then
            radiusx /= aspect
        End If

        'calculate a rectangle that circumscribes the ellipse
        Dim x1 As Single = x - radiusx, y1 As Single = y - radiusy
        Dim x2 As Single = x + radiusx, y2 As Single = y + radiusy

        'calculate the external rectangle the drawElipse and drawArc method
        Dim startPt As Point = ScaleCoordsToPixels(x, y)
        Dim p1 As Point = ScaleCoordsToPixels(x1, y1)
        Dim p2 As Point = ScaleCoordsToPixels(x2, y2)
        Dim ux1 As Integer = Math.Min(p1.X, p2.X), uy1 As Integer = Math.Min(p1.Y, p2.Y)
        ' Width and height are at least one pixel, so a zero or tiny radius still yields a
        ' drawable 1x1 rectangle.
        Dim ux2 As Integer = Math.Max(Math.Abs(p2.X - p1.X), 1)
        Dim uy2 As Integer = Math.Max(Math.Abs(p2.Y - p1.Y), 1)
        Dim externalRect As New Rectangle(ux1, uy1, ux2, uy2)

        ' With aspect 1 a circle must stay round even when the X and Y scales differ. The
        ' rectangle is squared to its width and moved vertically by half the height difference.
        ' With width 40 and height 60, Y grows by 10 and the height becomes 40. When the height is
        ' the smaller side, the shift is negative.
        If aspect = 1 AndAlso externalRect.Width <> externalRect.Height Then
            externalRect = New Rectangle(externalRect.X, externalRect.Y + (externalRect.Height - externalRect.Width) \ 2, externalRect.Width, externalRect.Width)
        End If

        Dim gr As Graphics = AllocateGraphics()

        ' Only the exact default arc values draw a closed ellipse. Any other pair, including 0 to
        ' a value merely close to 2 pi, takes the arc branch.
        If arcStart = 0 AndAlso arcEnd = 2 * Math.PI Then
            'draw an ellipse with the current FillStyle
            If FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    gr.FillEllipse(br, externalRect)
                End Using
            End If
            Using drawPen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, DrawMode, FillColor, FillStyle, Drawing2D.LineCap.Flat)
                gr.DrawEllipse(drawPen, externalRect)
            End Using
        Else
            'also draws the circle edge in different cases
            Dim drawEdgeStart As Boolean = arcStart < 0
            Dim drawEdgeEnd As Boolean = arcEnd < 0

            'convert negative radians to their positive arc equivalent
            arcStart = 2 * Math.PI - Math.Abs(arcStart)
            arcEnd = 2 * Math.PI - Math.Abs(arcEnd)
            'calculate arcsweep
            Dim arcSweep As Double = arcStart - arcEnd
            ' The conversion turns VB6 counter-clockwise angles into GDI+ clockwise ones, and the
            ' arc is drawn from arcEnd, sweeping towards arcStart. Start 0 and end pi/2 become 2
            ' pi and 3 pi/2, giving a sweep of pi/2: a quarter arc from 270 to 360 degrees, which
            ' is the upper right quadrant. A negative sweep wraps by adding 2 pi, so start pi and
            ' end pi/2 give a sweep of 3 pi/2.
            If arcSweep < 0 Then arcSweep += (2 * Math.PI)

            ' A slice is filled only when both angles were negative, so that both radius lines
            ' close it. An open arc or a one-sided slice is never filled.
            If drawEdgeStart AndAlso drawEdgeEnd AndAlso FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                'with .NET, we must treat FillPie differently when the slice is drawn triangular (no arc)
                Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    'Rearrange angles to match .NET orientation
                    gr.FillPie(br, externalRect, Functions.ToDegrees(arcEnd), Functions.ToDegrees(arcSweep))
                End Using
            End If
            Using drawPen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, DrawMode, FillColor, FillStyle, Drawing2D.LineCap.Flat)
                gr.DrawArc(drawPen, externalRect, Functions.ToDegrees(arcEnd), Functions.ToDegrees(arcSweep))
                ' A negative arcStart or arcEnd, tested before the conversion, adds a radius line
                ' from the centre to that end of the arc. EvalLineEndPoint receives the converted
                ' angle and applies the same aspect scaling as the radii.
                If drawEdgeStart Then gr.DrawLine(drawPen, startPt, EvalLineEndPoint(x, y, radius, aspect, arcStart))
                If drawEdgeEnd Then gr.DrawLine(drawPen, startPt, EvalLineEndPoint(x, y, radius, aspect, arcEnd))
            End Using
        End If

        ' After drawing, the current point is the centre, including any Step offset, not a point
        ' on the circle.
        ReleaseGraphics(gr)
        'return the current point
        CurrentX = x
        CurrentY = y
    End Sub

    ''' <summary>
    ''' Wipes the window and, unless preserveSavedGraphics is set, the AutoRedraw buffer too, then
    ''' redraws the picture. With preserveSavedGraphics the buffer is painted back over the cleared
    ''' window instead. Window redraw is suspended for the duration.
    ''' </summary>
    Private Sub ClearGraphics(preserveSavedGraphics As Boolean)
        'don't raise Paint events while this method executes
        SetRedrawFlag(False)

        'get a Graphics object for the whole area, including borders
        Dim gr As Graphics
        If _useDoubleBufferGraphics Then
            gr = GetDoubleBufferGraphics()
        Else
            gr = CreateGraphics()
        End If

        'delete all current graphics and render the picture
        VB6Utils.ClearGraphics(gr, BackColor, DisplayRectangle)
        If AutoRedrawGraphics IsNot Nothing Then
            If preserveSavedGraphics Then
                RenderAutoRedrawGraphics(gr)
            Else
                AutoRedrawGraphics.Graphics.Clear(BackColor)
                RenderPicture(False)
            End If
        Else
            RenderPicture(False)
        End If
        'make lightweight controls refresh their background
        VB6Utils.RefreshLightweightControls(Me, gr)

        'reactivate events and refresh
        If Not _useDoubleBufferGraphics Then
            ' A window Graphics is owned here and disposed. The double buffer belongs to the Paint
            ' dispatch, so here it is only redrawn with the picture.
            gr.Dispose()
        Else
            DrawPicture(gr)
        End If
        SetRedrawFlag(True)
        RefreshMe()
    End Sub

    Public Shadows Sub Cls()
        ' With AutoRedraw on, the persistent buffer is wiped. With it off, a leftover buffer is
        ' kept and painted back. The current point returns to the scale origin, ScaleLeft and
        ' ScaleTop, not to 0,0.
        ClearGraphics(Not AutoRedraw)
        'reset the current point
        CurrentX = ScaleLeft
        CurrentY = ScaleTop
    End Sub

    Private Sub IVB6ControlContainer_Invalidate() Implements IVB6ControlContainer.Invalidate
        InvalidateMe()
    End Sub

    Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    Private Sub ControlAdded_Handler(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded, Me.ControlRemoved
        ' Adding or removing a VB6Image or VB6Label drops the cached list. TransparentControls
        ' passes the field to VB6Utils.GetTransparentControls on every read.
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then _transparentControls = Nothing
    End Sub

    ''' <summary>
    ''' Order matters. The HDC is released first because its Graphics may belong to a buffer
    ''' disposed below, and each buffer's Graphics is disposed before the buffer and its context.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        'release the hdc if any
        ReleaseHdc()

        'release the icon if any
        Functions.DisposeClear(_mouseIcon)
        'dispose the in-memory graphics
        If AutoRedrawGraphics IsNot Nothing AndAlso AutoRedrawGraphics.Graphics IsNot Nothing Then
            AutoRedrawGraphics.Graphics.Dispose()
        End If
        Functions.DisposeClear(AutoRedrawGraphics)
        Functions.DisposeClear(AutoRedrawContext)
        'dispose the offscreen bitmap if any
        If _doubleBufferGraphics IsNot Nothing AndAlso _doubleBufferGraphics.Graphics IsNot Nothing Then
            _doubleBufferGraphics.Graphics.Dispose()
        End If
        Functions.DisposeClear(_doubleBufferGraphics)
        Functions.DisposeClear(_doubleBufferContext)
        'dispose PrintFont
        PrintFont = Nothing
        MyBase.Dispose(disposing)
    End Sub


    Public Shadows Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        'start a drag-and-drop operation
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Private Sub DrawPicture(gr As Graphics)
        If Picture Is Nothing Then Exit Sub


        Dim currentLayout As ImageLayout = Me.BackgroundImageLayout
        Select Case currentLayout
            Case ImageLayout.None
                gr.DrawImage(Picture, 0, 0, Picture.Width, Picture.Height)

            Case ImageLayout.Tile
                Using imageAttr As New ImageAttributes()
                    imageAttr.SetWrapMode(Drawing2D.WrapMode.Tile)
                    gr.DrawImage(Picture, DisplayRectangle, 0, 0, DisplayRectangle.Width, DisplayRectangle.Height, _
                        GraphicsUnit.Pixel, imageAttr)
                End Using

            Case ImageLayout.Center
                ' The offsets go negative when the picture is larger than the area, cropping it
                ' evenly on both sides.
                Dim leftPos As Integer = ((DisplayRectangle.Width - Picture.Width) \ 2)
                Dim topPos As Integer = ((DisplayRectangle.Height - Picture.Height) \ 2)
                gr.DrawImage(Picture, leftPos, topPos, Picture.Width, Picture.Height)

            Case ImageLayout.Stretch
                'scale image to fit client area
                gr.DrawImage(Picture, 0, 0, DisplayRectangle.Width, DisplayRectangle.Height)

            ' Zoom fits the height first, falls back to the width when the result is too wide,
            ' then centres the image. A 400x200 picture in 300x300 would be 600 wide, so it
            ' becomes 300x150 at 0,75. Integer division truncates.
            Case ImageLayout.Zoom
                'this is really tricky. We try to make the image fit the DisplayRectangle,
                'but without changing its aspect ratio
                Dim newWidth As Integer = (CInt(Picture.Width) * DisplayRectangle.Height) \ Picture.Height
                Dim newHeight As Integer = DisplayRectangle.Height
                If newWidth > DisplayRectangle.Width Then
                    newWidth = CInt(DisplayRectangle.Width)
                    newHeight = (CInt(Picture.Height) * DisplayRectangle.Width) \ Picture.Width
                End If
                'center the control in the displayrectangle
                Dim x As Integer = (DisplayRectangle.Width - newWidth) \ 2
                Dim y As Integer = (DisplayRectangle.Height - newHeight) \ 2
                'render the image
                gr.DrawImage(Picture, x, y, newWidth, newHeight)
        End Select
    End Sub

    ''' <summary>
    ''' In vbUser with a FixedSingle border, the ratios are recomputed against the outer size minus
    ''' two pixels. ScaleWidth and ScaleHeight are read through the old ratio first. A ScaleWidth of
    ''' 1000 on a control 202 pixels wide gives 5 units per pixel.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        'restore ratio values after a Resize has modified them (only in user mode)
        If ScaleMode = VBRUN.ScaleModeConstants.vbUser AndAlso BorderStyle = VB6BorderStyleConstants.FixedSingle Then
            _ratioX = ScaleWidth / (Size.Width - 2)
            _ratioY = ScaleHeight / (Size.Height - 2)
        End If
    End Sub

    ''' <summary>
    ''' Returns the pixel point lying length units from the centre along the given angle, with
    ''' aspect scaling as in Circle. A negative ScaleWidth or ScaleHeight mirrors the offset on that
    ''' axis.
    ''' </summary>
    Private Function EvalLineEndPoint(x As Single, y As Single, length As Single, aspect As Single, radians As Double) As Point
        'get the point the line must pass through
        Dim xpos As Single = CSng(length * Math.Cos(radians))
        Dim ypos As Single = CSng(-length * Math.Sin(radians))
        'correct the point negating it if the coords system is not upside down
        If Me.ScaleWidth < 0 Then xpos = -xpos
        If Me.ScaleHeight < 0 Then ypos = -ypos
        'modify x,y if Aspect is provided
        If aspect < 1 Then
            ypos *= aspect
        ElseIf aspect > 1 Then
            xpos /= aspect
        End If
        Return ScaleCoordsToPixels(x + xpos, y - ypos)
    End Function

    ''' <summary>
    ''' Converts pixels to scale units as x * _ratioX, plus ScaleLeft unless isSize is set. Ten
    ''' pixels at 15 twips per pixel with ScaleLeft 0 give 150.
    ''' </summary>
    Friend Function FromPixelsX(x As Integer, Optional isSize As Boolean = False) As Single
        FromPixelsX = x * _ratioX
        If Not isSize Then FromPixelsX += ScaleLeft
    End Function

    Private Function IVB6ControlContainer_FromPixelsX(x As Integer, Optional isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        Return Me.FromPixelsX(x, isSize)
    End Function

    Friend Function FromPixelsY(y As Integer, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Single
        If Not isSize AndAlso Not ignoreMenu Then y -= VB6Utils.GetMainMenuHeight(Me)
        FromPixelsY = y * _ratioY
        If Not isSize Then FromPixelsY += ScaleTop
    End Function

    Private Function IVB6ControlContainer_FromPixelsY(y As Integer, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return Me.FromPixelsY(y, isSize, ignoreMenu)
    End Function

    Private Function GetBorderSize() As Size
        'calculate the backbuffer size. Can't use ClientSize 
        '   because that property is not updated until Resize event fires
        Dim borderWidth As Integer
        If MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None Then
            borderWidth = 0
        ElseIf MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle Then
            borderWidth = 2
        Else
            borderWidth = 4
        End If
        Return New Size(borderWidth, borderWidth)
    End Function

    ''' <summary>
    ''' This buffer lives only until the end of the current Paint dispatch, where OnPaint renders
    ''' and disposes it. It is sized from the outer size, like the AutoRedraw buffer.
    ''' </summary>
    Private Function GetDoubleBufferGraphics() As Graphics
        'mantain a Graphics object for the drawing surface
        If _doubleBufferGraphics Is Nothing Then
            'create a DoubleBufferContext graphic context if not present
            If _doubleBufferContext Is Nothing Then _doubleBufferContext = New BufferedGraphicsContext
            'allocate if not present
            Dim bordersize As Size = GetBorderSize()
            _doubleBufferRect = New Rectangle(0, 0, MyBase.Width - bordersize.Width, MyBase.Height - bordersize.Height)
            _doubleBufferGraphics = _doubleBufferContext.Allocate(CreateGraphics, _doubleBufferRect)
            'always start drawing with an empty background
            _doubleBufferGraphics.Graphics.Clear(BackColor)
            'draw whatever picture is present
            If Picture IsNot Nothing Then DrawPicture(_doubleBufferGraphics.Graphics)
        End If
        Return _doubleBufferGraphics.Graphics
    End Function

    Private Sub InvalidateMe()
        If Not _ignoreInvalidate Then Invalidate()
    End Sub

    ''' <summary>
    ''' Arrow keys, alone or with Shift, are claimed as input so they reach KeyDown and KeyUp
    ''' instead of moving focus.
    ''' </summary>
    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        'PictureBox gets the arrow key by default,
        '   so they don't raise KeyUp/KeyDown events
        Select Case keyData
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down, Keys.Right, _
                Keys.Left Or Keys.Shift, Keys.Up Or Keys.Shift, Keys.Down Or Keys.Shift, _
                (Keys.Right Or Keys.Shift), (Keys.Left Or Keys.Shift)
                Return True
            Case Else
                Return MyBase.IsInputKey(keyData)
        End Select
    End Function

    ''' <summary>
    ''' After a Move drop the source loses its picture, and setting Picture to Nothing also clears
    ''' the drawing.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
        If effects = VBRUN.OLEDropEffectConstants.vbDropEffectMove Then Picture = Nothing
    End Sub

    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        VB6Utils.ProcessOLEGiveFeedback(effects, defaultCursors)
    End Sub

    ''' <summary>
    ''' Drag data and allowed effects are set only when there is a picture; otherwise both keep the
    ''' values passed in.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        If Picture IsNot Nothing Then
            data.SetData(Picture, 2)
            effects = VBRUN.OLEDropEffectConstants.vbDropEffectCopy Or VBRUN.OLEDropEffectConstants.vbDropEffectMove
        End If
    End Sub

    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Line(options As VBRUN.GraphicsOptions, x2 As Single, y2 As Single, Optional color As Integer = &H80000000) Implements IVB6GraphicsSupport.Line
        ' The single point is the end of the line, and the start is the current point. A Step flag
        ' is therefore moved to Step2, which offsets the end from that start instead of shifting
        ' the start.
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then options = (options And Not VBRUN.GraphicsOptions.Step) Or VBRUN.GraphicsOptions.Step2
        ' The default &H80000000 stands for an omitted colour: the ForeColor.
        Line(options, CurrentX, CurrentY, x2, y2, If(color = &H80000000, Nothing, CObj(color)))
    End Sub

    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub Line(options As VBRUN.GraphicsOptions, x1 As Single, y1 As Single, x2 As Single, y2 As Single, _
        Optional color As Object = Nothing) Implements IVB6GraphicsSupport.Line
        If color Is Nothing Then color = ForeColor
        'cope with Step parameters
        If (options And VBRUN.GraphicsOptions.Step) <> 0 Then
            x1 += CurrentX
            y1 += CurrentY
        End If
        ' Step2 is applied after Step, so the end offset is taken from the already shifted start.
        ' With CurrentX 100, x1 10, x2 50 and both flags, the start is 110 and the end is 160.
        If (options And VBRUN.GraphicsOptions.Step2) <> 0 Then
            x2 += x1
            y2 += y1
        End If

        Dim start As Point = ScaleCoordsToPixels(x1, y1)
        Dim [end] As Point = ScaleCoordsToPixels(x2, y2)

        'there are so many differences between .NET and VB6 in drawing lines and boxes
        '   that I found easier to write the code ex-novo
        If DrawMode <> VBRUN.DrawModeConstants.vbCopyPen Then
            'use lower-level Win32 API
            If FillStyle = 0 Then options = options Or VBRUN.GraphicsOptions.BoxFilled
            Dim GDIcolor As Color = VB6Support.FromOleColor6(color)
            ' Raster draw modes bypass GDI+. With AutoRedraw they draw into the buffer graphics;
            ' otherwise they draw straight onto the window handle, where the next repaint can
            ' erase them.
            If AutoRedraw Then
                'draw on .NET internal bitmap
                Dim gr As Graphics = AllocateGraphics()
                APIWrappers.DrawLine(gr, start, [end], GDIcolor, DrawMode, DrawStyle, options, DrawWidth)
                ReleaseGraphics(gr)
            Else
                'draw directly on UserControl surface
                APIWrappers.DrawLine(Handle, start, [end], GDIcolor, DrawMode, DrawStyle, options, DrawWidth)
            End If
            Exit Sub
        End If

        'always work on a .NET bitmap, never on the real surface
        Dim graph As Graphics = AllocateGraphics()

        ' Box corners may arrive in any order; the rectangle is normalised to the smaller
        ' coordinates and absolute sizes. The interior uses FillColor and FillStyle, and the
        ' outline uses the line color.
        If (options And VBRUN.GraphicsOptions.Box) <> 0 Then
            'scale coords to give a real pixel size
            Dim x As Integer = Math.Min(start.X, [end].X), y As Integer = Math.Min(start.Y, [end].Y)
            Dim boxWidth As Integer = Math.Abs([end].X - start.X), boxHeight As Integer = Math.Abs([end].Y - start.Y)
            Dim rect As New Rectangle(x, y, boxWidth, boxHeight)

            'draw interior when FillStyle is <> transparent
            If FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent Then
                Using br As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    graph.FillRectangle(br, rect)
                End Using
            End If

            Using drawPen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, DrawMode, FillColor, FillStyle, Drawing2D.LineCap.Flat)
                graph.DrawRectangle(drawPen, rect)
            End Using
        ElseIf (options And VBRUN.GraphicsOptions.BoxFilled) <> 0 Then
            'scale coords to give a real pixel size
            Dim x As Integer = Math.Min(start.X, [end].X), y As Integer = Math.Min(start.Y, [end].Y)
            Dim boxWidth As Integer = Math.Abs([end].X - start.X), boxHeight As Integer = Math.Abs([end].Y - start.Y)
            Dim rect As New Rectangle(x, y, boxWidth, boxHeight)

            ' BoxFilled fills with the line color as a solid brush, ignoring FillColor and
            ' FillStyle, and draws no separate outline.
            Using br As Brush = VB6Utils.CreateBrush(color, VBRUN.FillStyleConstants.vbFSSolid)
                graph.FillRectangle(br, rect)
            End Using
        Else
            'draw a real line; don't set EndLineCap = Square or you break
            'PSET compatibility (pixels added at beginning and end of line)

            Using drawPen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, DrawMode, FillColor, FillStyle, Drawing2D.LineCap.Round)
                graph.DrawLine(drawPen, start, [end])
            End Using
        End If

        ' The current point moves to the end point after Step2 has been applied.
        ReleaseGraphics(graph)

        'update current point
        CurrentX = x2
        CurrentY = y2
    End Sub

    Public Shadows Sub LinkExecute(command As String)
        DDEHelper.LinkExecute(command)
    End Sub

    Public Shadows Sub LinkPoke()
        DDEHelper.LinkPoke()
    End Sub

    Public Shadows Sub LinkRequest()
        DDEHelper.LinkRequest()
    End Sub

    Public Shadows Sub LinkSend()
        DDEHelper.LinkSend()
    End Sub

    Public Shadows Sub Move(left As Single, Optional top As Single = Single.MinValue, _
                           Optional width As Single = Single.MinValue, _
                           Optional height As Single = Single.MinValue) _
                           Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Shadows Sub OLEDrag() Implements IVB6DragDropSource.OLEDrag
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Protected Overrides Sub OnBackgroundImageChanged(e As EventArgs)
        MyBase.OnBackgroundImageChanged(e)
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        Dim args As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' A press close enough in time and place to the previous one raises DblClick instead of
        ' MouseDown. Clearing MouseDownTime makes a third press start a new pair rather than raise
        ' a second DblClick.
        If VB6Utils.IsDoubleClick(MouseDownTime, MouseDownPosition) Then
            'raise the DblClick event instead
            VB6Utils.DispatchEvent(Me, "DblClick")
            'prevent 3-clicks to raise 2 DblClick events
            MouseDownTime = Nothing
        Else
            MouseDownTime = Date.Now
            MouseDownPosition = Control.MousePosition
            VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        VB6Utils.NotifyMouseLeave(Me)
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
        ' Click follows every MouseUp, including the release after a DblClick.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    ''' <summary>
    ''' Paint order: base painting comes first. Next is the AutoRedraw buffer or, for layout None,
    ''' the picture drawn below the menu. The Paint event follows when AutoRedraw is off, and
    ''' lightweight controls are drawn on top.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' Skips a single paint, but base painting has already happened by then.
        If IgnoreNextPaintEvent Then
            IgnoreNextPaintEvent = False
            Exit Sub
        End If
        ' The buffer is rendered whenever it exists, even after AutoRedraw was switched off, until
        ' RenderPicture discards it.
        If AutoRedrawGraphics IsNot Nothing Then
            'render the in-memory buffer.
            RenderAutoRedrawGraphics(e.Graphics)
        ElseIf Picture IsNot Nothing AndAlso MyBase.BackgroundImageLayout = ImageLayout.None Then
            e.Graphics.DrawImage(Picture, 0, VB6Utils.GetMainMenuHeight(Me), Picture.Width, Picture.Height)
        End If

        'VB6 FEATURE: when the AutoRedraw property is set to False, output
        '   of the Print and Line/Circle/Pset methods can be erased by the above
        '   screen refresh. This forces the program to call the Refresh method
        '   after any drawing in the Paint event, but setting AutoRedraw to True
        '   causes the drawings to persist. This can be modeled correctly in .NET
        '   thanks to the double-buffering technique.
        If Not AutoRedraw Then
            ' With DoubleBuffered on, graphics calls made by the Paint handler go to a buffer that
            ' is rendered once and then discarded, so every Paint starts from a fresh buffer.
            ' Finally restores the flags even when the handler throws.
            Try
                _ignoreInvalidate = True
                _useDoubleBufferGraphics = Me.DoubleBuffered
                VB6Utils.DispatchEvent(Me, "Paint")
                ' Reached only when the handler returns normally; the Picture setter depends on
                ' this flag.
                _paintEventFired = True
            Finally
                'reenable Refresh method
                If _doubleBufferGraphics IsNot Nothing Then
                    'refresh the surface
                    _doubleBufferGraphics.Render(e.Graphics)
                    If _doubleBufferGraphics.Graphics IsNot Nothing Then _doubleBufferGraphics.Graphics.Dispose()
                    Functions.DisposeClear(_doubleBufferGraphics)
                End If
                _useDoubleBufferGraphics = False
                _ignoreInvalidate = False
            End Try
        End If
        'make lightweight controls refresh their background
        VB6Utils.RefreshLightweightControls(Me, e.Graphics)
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        If AutoRedrawGraphics IsNot Nothing Then
            'allocate a larger bitmap that covers both old and new area
            'resize the inmemory backbuffer if necessary because user has disabled AutoSize
            'calculate the new backbuffer size
            Dim BorderSize As Size = GetBorderSize()
            ' The buffer only grows. Each side is the larger of the new outer size less borders
            ' and the old buffer size, so content survives shrinking and growing back. Resizing an
            ' old 200x100 buffer to 150x300 gives 200x300, and an unchanged size causes no
            ' reallocation.
            Dim w As Integer = Math.Max(MyBase.Width - BorderSize.Width, AutoRedrawRect.Width)
            Dim h As Integer = Math.Max(MyBase.Height - BorderSize.Height, AutoRedrawRect.Height)
            Dim rect As New Rectangle(0, 0, w, h)
            If rect.Width <> AutoRedrawRect.Width OrElse rect.Height <> AutoRedrawRect.Height Then
                'create the new backbuffer
                Dim newAutoRedrawGraphics As BufferedGraphics = AutoRedrawContext.Allocate(CreateGraphics, rect)
                'redraw background (picture is erased this way, but
                '   not at designtime, so we must imitate this
                newAutoRedrawGraphics.Graphics.Clear(MyBase.BackColor)
                'copy old contents to new backbuffer
                APIWrappers.CopyGraphics(AutoRedrawGraphics.Graphics, newAutoRedrawGraphics.Graphics, rect)
                'dispose old backbuffer
                If AutoRedrawGraphics.Graphics IsNot Nothing Then AutoRedrawGraphics.Graphics.Dispose()
                'replace with new backbuffer
                Functions.DisposeClear(AutoRedrawGraphics)
                ' The new buffer is cleared to BackColor and receives a copy of the old one, and
                ' only then is the old buffer disposed. The picture is not redrawn.
                AutoRedrawGraphics = newAutoRedrawGraphics
                AutoRedrawRect = rect
            End If
        End If

        'complete resizing and fire Resize event
        MyBase.OnResize(e)
        ' While the control is initializing in vbUser, the saved scale sizes are reassigned so the
        ' ratios follow the new client size rather than keeping the old units per pixel.
        If VB6Utils.ControlIsInitializing(Me) AndAlso ScaleMode = VBRUN.ScaleModeConstants.vbUser Then
            ScaleWidth = _saveScaleWidth
            ScaleHeight = _saveScaleHeight
        End If
        'VB6 FEATURE: Print, Scale, Circle and Pset methods are absolutely
        '   ignored when executed inside the Resize event
        VB6EventDispatcher.Raise(Me, "Resize")
    End Sub

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Public Shared Widening Operator CType(obj As VB6PictureBox) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(var As VB6Variant) As VB6PictureBox
        Return VB6Variant.ConvertToType(Of VB6PictureBox)(var)
    End Operator

    ''' <summary>
    ''' The destination is a position with the menu offset skipped. The source origin is converted
    ''' as a size, so ScaleLeft and ScaleTop do not move it. Negative width2 or height2 take the
    ''' rest of the picture, and an omitted width1 or height1 copies the source size unscaled. At 15
    ''' twips per pixel, x2 300 and width2 -1 on a picture 100 pixels wide give a source 80 pixels
    ''' wide starting at pixel 20.
    ''' </summary>
    Public Sub PaintPicture(picture As Drawing.Image, x1 As Single, y1 As Single, _
        Optional width1 As Single = Single.MinValue, _
        Optional height1 As Single = Single.MinValue, _
        Optional x2 As Single = 0, Optional y2 As Single = 0, _
        Optional width2 As Single = -1, Optional height2 As Single = -1, _
        Optional opcode As VBRUN.DrawModeConstants = VBRUN.DrawModeConstants.vbNop) _
        Implements IVB6GraphicsSupport.PaintPicture
        'NOTE: the source picture is first clipped to the (x2, y2, width2, height2)
        '   rectangle, and then the resulting image is stretched/shrinked to fit the
        '   (x1, y1, width1, height1) rectangle.
        If picture IsNot Nothing Then
            Dim gr As Graphics = AllocateGraphics()
            Dim point1 As Point = ScaleCoordsToPixels(x1, y1, False, True)
            Dim point2 As Point = ScaleCoordsToPixels(x2, y2, True)
            Dim dim1 As Point, dim2 As Point
            If width2 < 0 Then dim2.X = (picture.Width - point2.X) Else dim2.X = ToPixelsX(width2, True)
            If height2 < 0 Then dim2.Y = (picture.Height - point2.Y) Else dim2.Y = ToPixelsY(height2, True)
            If width1 = Single.MinValue Then dim1.X = dim2.X Else dim1.X = ToPixelsX(width1, True)
            If height1 = Single.MinValue Then dim1.Y = dim2.Y Else dim1.Y = ToPixelsY(height1, True)
            gr.DrawImage(picture, _
                New RectangleF(point1.X, point1.Y, dim1.X, dim1.Y), _
                New RectangleF(point2.X, point2.Y, dim2.X, dim2.Y), _
                GraphicsUnit.Pixel)
            ReleaseGraphics(gr)
        End If
    End Sub

    Friend Function PixelsToScaleCoords(x As Integer, y As Integer, _
        Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As PointF
        Dim x2 As Single = FromPixelsX(x, isSize)
        Dim y2 As Single = FromPixelsY(y, isSize, ignoreMenu)
        Return New PointF(x2, y2)
    End Function

    ''' <summary>
    ''' Reads the pixel from the surface AllocateGraphics picks: the AutoRedraw buffer when it is
    ''' enabled, otherwise the window.
    ''' </summary>
    Public Function Point(x As Single, y As Single) As Integer Implements IVB6GraphicsSupport.Point
        Dim pos As Point = ScaleCoordsToPixels(x, y)


        Dim gr As Graphics = AllocateGraphics()
        'get the color at a specified point "under" the surface
        'NOTE: if a hDC is alredy allocated we must free it and then 
        '   recreate it, otherwise the GetPixel() API fails
        If _hDC Then _hDCGraphics.ReleaseHdc()
        Dim pixelColor As Integer = APIWrappers.GetPixelColor(gr.GetHdc, pos.X, pos.Y)
        gr.ReleaseHdc()
        'recreate the previous hDC
        If _hDC Then
            _hDC = _hDCGraphics.GetHdc.ToInt32
        End If
        ReleaseGraphics(gr)
        Return pixelColor
    End Function

    <VB6Annotation(GraphicMethod:=True)> _
    Public Shadows Sub Print(ParamArray arguments() As Object) Implements IVB6GraphicsSupport.Print
        VB6Utils.DrawText(Me, Me, arguments)
    End Sub

    Public Sub PrintLine(ParamArray arguments() As Object)
        Me.Print(arguments)
        Me.Print(vbCrLf)
    End Sub


    Private Sub ProcessDragDrop(e As DragEventArgs)
        If VB6Utils.IsDesignMode Then Exit Sub

        'NOTE: only Bitmap format is supported
        If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
            ' Automatic drop accepts only bitmap data. An exception while reading or assigning it
            ' is swallowed, so Picture is left as it was. Manual mode raises OLEDragDrop instead.
            If e.Data.GetDataPresent(DataFormats.Bitmap, True) Then
                Try
                    Picture = CType(e.Data.GetData(DataFormats.Bitmap, True), Drawing.Image)
                Catch
                    'ignore errors here
                End Try
            End If
        Else
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub

    Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
        'NOTE: only Bitmap format is supported
        VB6Utils.ProcessOLEDragOver(Me, OLEDropMode, DataFormats.Bitmap, e, state)
    End Sub

    <VB6Annotation(GraphicMethod:=True)> _
    Public Sub PSet(options As VBRUN.GraphicsOptions, x As Single, y As Single, Optional color As Object = Nothing) Implements IVB6GraphicsSupport.PSet
        ' A point is drawn as a horizontal line DrawWidth pixels long, converted to scale units,
        ' and Step2 makes (length, 0) an offset from x, y. At 15 twips per pixel, DrawWidth 1
        ' gives a length of 15. The current point therefore ends at x plus that length, and a Step
        ' flag still makes x, y relative to the current point.
        Dim length As Single = FromPixelsX(DrawWidth, True)
        Line(options Or VBRUN.GraphicsOptions.Step2, x, y, length, 0, color)
    End Sub

    Private Sub RefreshMe()
        If Not _ignoreInvalidate Then MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Buffered surfaces belong to the control, so they are kept and only a repaint is requested. A
    ''' window Graphics is disposed.
    ''' </summary>
    Protected Sub ReleaseGraphics(gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        If AutoRedraw OrElse _useDoubleBufferGraphics Then InvalidateMe() Else gr.Dispose()
    End Sub

    ''' <summary>
    ''' Also called from Dispose before the buffers are freed, because _hDCGraphics can be the
    ''' AutoRedraw buffer's own Graphics. Failures are only traced, and _hDC is cleared anyway.
    ''' </summary>
    Public Sub ReleaseHdc()
        'release the hDC if any
        If _hDC <> 0 Then
            Try
                Dim hDC2 As New IntPtr(_hDC)
                _hDCGraphics.ReleaseHdc(hDC2)
                ReleaseGraphics(_hDCGraphics)
            Catch ex As Exception
                Trace.WriteLine(String.Format("Error in {0}.ReleaseHdc method: {1}", Name, ex.Message))
            End Try

            _hDC = 0
        End If
    End Sub

    Private Function RenderAutoRedrawGraphics(gr As Graphics) As Boolean
        If AutoRedrawGraphics Is Nothing Then Return False
        ' When gr is the Graphics holding the HDC, the HDC is released around Render and _hDC
        ' receives the new handle.
        If _hDC AndAlso gr Is _hDCGraphics Then _hDCGraphics.ReleaseHdc()
        AutoRedrawGraphics.Render(gr)
        If _hDC AndAlso gr Is _hDCGraphics Then _hDC = _hDCGraphics.GetHdc.ToInt32
        Return True
    End Function

    ''' <summary>
    ''' Applies AutoSize and the layout for the current picture, then redraws. The shadowed
    ''' BackgroundImageLayout is the requested layout, and MyBase.BackgroundImageLayout is the one
    ''' actually painted; only the base value changes here. Nothing happens when Picture is Nothing.
    ''' </summary>
    Private Sub RenderPicture(Optional ignoreAllocateGraphics As Boolean = False)
        If Picture IsNot Nothing Then
            Dim bordersize As Size = GetBorderSize()
            'when AutoSize is True, size the control to fit the picture it if
            '   contains a bitmap or an enhanced metafile
            '   The picture is rendered in a top left corner
            'When AutoSize is False, set BackgroundImageLayout according to the type of
            '   picture contained, if it hasn't been manually modified by the program user
            '   VB6 FEATURE: Bitmaps are aligned in the top-left corner; other
            '      picture types are sized to the control's client area
            If AutoSize Then
                MyBase.BackgroundImageLayout = ImageLayout.None
                ' AutoSize sizes the control to the picture plus the border size, with the picture
                ' placed at the top left.
                Me.Size = New Size(Picture.Width + bordersize.Width, Picture.Height + bordersize.Height)
            ElseIf BackgroundImageLayout = ImageLayout.None Then
                'set the best ImageLayout according to Picture.Type
                Dim newImageLayout As ImageLayout = If(TypeOf Picture Is Imaging.Metafile, ImageLayout.Stretch, ImageLayout.None)
                ' A requested layout of None means automatic: metafiles stretch to fill, and
                ' bitmaps stay at the top left.
                If newImageLayout <> MyBase.BackgroundImageLayout Then MyBase.BackgroundImageLayout = newImageLayout
            ElseIf MyBase.BackgroundImageLayout <> BackgroundImageLayout Then
                MyBase.BackgroundImageLayout = BackgroundImageLayout
            End If

            If AutoRedraw Then
                'draw it on the in-memory buffer
                If ignoreAllocateGraphics Then Exit Sub
                Dim gr As Graphics = AllocateGraphics()
                DrawPicture(gr)
                VB6Utils.RefreshLightweightControls(Me, gr)
                ReleaseGraphics(gr)
            ElseIf AutoRedrawGraphics IsNot Nothing Then
                'discard the in-memory buffer
                AutoRedrawGraphics.Dispose()
                ' Without AutoRedraw a leftover buffer is discarded, so OnPaint stops rendering
                ' it.
                AutoRedrawGraphics = Nothing
            End If

            'make ourselves refresh
            InvalidateMe()
        End If

    End Sub

    ''' <summary>
    ''' Scale(x1, y1, x2, y2) sets the origin to x1, y1 and the sizes to x2 - x1 and y2 - y1.
    ''' Scale(0, 100, 100, 0) therefore makes Y grow upwards, with ScaleHeight -100. With no
    ''' arguments the mode returns to twips, and any other argument count throws.
    ''' </summary>
    <VB6Annotation(GraphicMethod:=True)> _
    Public Shadows Sub Scale(ParamArray args() As Single) Implements IVB6GraphicsSupport.Scale
        If args.Length = 0 Then
            SetUserScaleMode(VBRUN.ScaleModeConstants.vbTwips)
        ElseIf args.Length <> 4 Then
            Throw New ArgumentException("Invalid number of arguments")
        Else
            ScaleLeft = args(0)
            ScaleTop = args(1)
            ScaleWidth = args(2) - args(0)
            ScaleHeight = args(3) - args(1)
        End If
    End Sub

    Friend Function ScaleCoordsToPixels(x As Single, y As Single, _
        Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Point
        Dim x2 As Integer = ToPixelsX(x, isSize)
        Dim y2 As Integer = ToPixelsY(y, isSize, ignoreMenu)
        Return New Point(x2, y2)
    End Function

    Public Shadows Function ScaleX(width As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        Return ScaleXY(width, fromScale, toScale, True)
    End Function
    Private Function ScaleXY(value As Single, fromScale As Integer, toScale As Integer, xAxis As Boolean) As Single
        Return VB6Utils.ScaleXY(Me, Me.DesignMode, ScaleMode, value, fromScale, toScale, xAxis)
    End Function

    Public Shadows Function ScaleY(height As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        Return ScaleXY(height, fromScale, toScale, False)
    End Function

    ''' <summary>
    ''' Maps the VB6 style and Appearance to the base border: None stays None, Flat becomes
    ''' FixedSingle, and anything else becomes Fixed3D. RenderPicture(True) then reapplies AutoSize
    ''' and the layout without repainting the buffer.
    ''' </summary>
    Private Sub SetBorderStyle()
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        ElseIf Appearance = VB6AppearanceConstants.Flat Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Else
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        End If
        'update the picture (VB6 quirk: Stretch style or Zoom style
        '   is changed to top left if control is resized)
        RenderPicture(True)
    End Sub

    Public Shadows Sub SetFocus()
        Focus()
    End Sub

    ''' <summary>
    ''' Suspends or resumes window redraw with WM_SETREDRAW. Does nothing while the control is
    ''' invisible. The message goes to MyBase.WndProc directly, so the filter in WndProc never sees
    ''' it.
    ''' </summary>
    Private Sub SetRedrawFlag(enabled As Boolean)
        If Not Me.Visible Then Exit Sub
        Dim wparam As IntPtr = If(enabled, CType(1, IntPtr), IntPtr.Zero)
        Dim msg As Message = Message.Create(Me.Handle, Win32.WM_SETREDRAW, wparam, IntPtr.Zero)
        'this message can cause the containing form to receive a MOUSEMOVE
        'message, resulting in an extra mousemove event
        If enabled Then VB6Utils.IgnoreThisEvent = "MouseMove"
        MyBase.WndProc(msg)
    End Sub

    ''' <summary>
    ''' Changing the mode resets the origin to 0,0 at run time. During initialization the origin is
    ''' kept, so serialized ScaleLeft and ScaleTop values survive loading. Only fixed modes
    ''' recompute the ratios; switching to vbUser keeps the current ratio, so ScaleWidth and
    ''' ScaleHeight read unchanged until they are assigned. In design mode only the stored mode
    ''' changes.
    ''' </summary>
    Private Sub SetUserScaleMode(Optional newScaleMode As VBRUN.ScaleModeConstants = VBRUN.ScaleModeConstants.vbUser)
        If newScaleMode = VBRUN.ScaleModeConstants.vbHimetric Then
            VB6Errors.InvalidPropertyValue(Nothing)
        End If

        Dim oldScaleMode As VBRUN.ScaleModeConstants = ScaleMode
        _scaleMode = newScaleMode

        'when the scale mode changes, reset the origin at point (0,0)
        'and set the ratio values to match the new scale mode
        If Not VB6Utils.IsDesignMode AndAlso oldScaleMode <> newScaleMode Then
            If Not VB6Utils.ControlIsInitializing(Me) Then
                _scaleLeft = 0
                _scaleTop = 0
            End If

            If newScaleMode <> VBRUN.ScaleModeConstants.vbUser Then
                _ratioX = VB6Utils.UnitToPixelRatio(newScaleMode, True)
                _ratioY = VB6Utils.UnitToPixelRatio(newScaleMode, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always serialized, so the designer writes BackColor even when it matches a default.
    ''' </summary>
    Public Shadows Function ShouldSerializeBackColor() As Boolean
        Return True
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Function ShouldSerializeFillStyle() As Boolean
        Return FillStyle <> VBRUN.FillStyleConstants.vbFSTransparent
    End Function

    Public Function ShouldSerializeForeColor() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Scale sizes are persisted only in vbUser; in the other modes they follow from the size and
    ''' the unit. The origin is persisted only when it is nonzero.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleHeight() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleLeft() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser AndAlso ScaleLeft <> 0
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleMode() As Boolean
        Return ScaleMode <> VBRUN.ScaleModeConstants.vbTwips
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleTop() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser AndAlso ScaleTop <> 0
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeScaleWidth() As Boolean
        Return ScaleMode = VBRUN.ScaleModeConstants.vbUser
    End Function

    Public Overloads Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Public Shadows Function TextHeight(text As String) As Single Implements IVB6GraphicsSupport.TextHeight
        Dim gr As Graphics = AllocateGraphics()
        'measure text
        Dim pixels As Integer = VB6Utils.TextHeight(text, gr, If(PrintFont IsNot Nothing, PrintFont, Font))
        'release the graphics
        ReleaseGraphics(gr)
        'return the value in current scalemode units
        Return FromPixelsY(pixels, True)
    End Function

    ''' <summary>
    ''' The text is measured in pixels and converted as a size, so ScaleLeft does not shift the
    ''' result. With a negative ScaleWidth the width comes back negative.
    ''' </summary>
    Public Shadows Function TextWidth(text As String) As Single Implements IVB6GraphicsSupport.TextWidth
        Dim gr As Graphics = AllocateGraphics()
        'measure text
        Dim pixels As Integer = VB6Utils.TextWidth(text, gr, If(PrintFont IsNot Nothing, PrintFont, Font))
        'release the graphics
        ReleaseGraphics(gr)
        'return the value in current scalemode units
        Return FromPixelsX(pixels, True)
    End Function

    ''' <summary>
    ''' Converts a scale coordinate to pixels as (x - ScaleLeft) / _ratioX, rounded by CInt to the
    ''' nearest integer with halves going to even. In twips at 15 per pixel with ScaleLeft 0, 1500
    ''' gives 100. isSize skips the origin, for widths and heights.
    ''' </summary>
    Friend Function ToPixelsX(x As Single, Optional isSize As Boolean = False) As Integer
        If Not isSize Then x -= ScaleLeft
        Return CInt(x / _ratioX)
    End Function

    Private Function IVB6ControlContainer_ToPixelsX(x As Single, Optional isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        Return Me.ToPixelsX(x, isSize)
    End Function

    ''' <summary>
    ''' Works like ToPixelsX, then adds the main menu height for positions so that Y is measured
    ''' below a menu bar. FromPixelsY subtracts that height first, so the two must stay mirrored.
    ''' ignoreMenu skips the menu offset.
    ''' </summary>
    Friend Function ToPixelsY(y As Single, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Integer
        If Not isSize Then y -= ScaleTop
        ToPixelsY = CInt(y / _ratioY)
        If Not isSize AndAlso Not ignoreMenu Then ToPixelsY += VB6Utils.GetMainMenuHeight(Me)
    End Function

    Private Function IVB6ControlContainer_ToPixelsY(y As Single, Optional isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        Return Me.ToPixelsY(y, isSize, ignoreMenu)
    End Function

    ''' <summary>
    ''' The Alt handling runs once per control, since AltKeyHasBeenProcessed is never cleared here.
    ''' While waiting, every message except the awaited WM_ERASEBKGND is dropped, for up to 3
    ''' seconds.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        'this code completely emulates the DoEvents method which occurs
        'at the first WM_UPDATEUISTATE after Alt key has been pressed
        If Not AltKeyHasBeenProcessed AndAlso m.Msg = &H128 AndAlso Control.ModifierKeys = Keys.Alt Then
            'setup code to ignore all messages except WM_ERASEBKGND until that message arrives
            IgnoreUntilThisMsg = 20
            'setup a timeout of 3 seconds to restore the processing flow.
            IgnoreUntilThisMsgTimeOut = Date.Now.AddSeconds(3)
            'remember that we already performed it
            AltKeyHasBeenProcessed = True
        ElseIf IgnoreUntilThisMsg <> 0 Then
            'resume the processing flow when the awaited message has
            'arrived or when the timeout is reached
            If m.Msg <> IgnoreUntilThisMsg AndAlso Date.Now <= IgnoreUntilThisMsgTimeOut Then
                'eat this message, and get a new one
                Exit Sub
            End If
            ' The message that ends the wait is dropped as well, whether it is the awaited one or
            ' the first after the timeout.
            IgnoreUntilThisMsg = 0
            Exit Sub
        ElseIf m.Msg = 20 Then
            ' intercept WM_ERASEBKGND and eventually cancel it
            Dim form As VB6Form = TryCast(Me.Parent, VB6Form)
            ' Only a direct VB6Form parent is consulted. Inside any other container the erase
            ' always reaches the base class.
            If form IsNot Nothing AndAlso form.ChildrenMustIgnoreEraseBackground Then
                'bypass WMM_ERASEBKGND to avoid flicker, if property is set
                'VB6 FEATURE: Actually VB6 checks whether children are
                '   lightweight (as in this case), and does so on every
                '   WM_ERASEBKGND message
                Exit Sub
            End If
        End If
        MyBase.WndProc(m)
    End Sub

    Public Shadows Sub ZOrder(Optional position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

#Region "Properties"

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Align As VBRUN.AlignConstants
        Get
            Return VB6Utils.AlignGet(Me)
        End Get
        Set(value As VBRUN.AlignConstants)
            VB6Utils.AlignSet(Me, value)
        End Set
    End Property

    <Category("Appearance"), _
     DefaultValue(VB6AppearanceConstants.ThreeD), _
     Localizable(True)> _
    Public Property Appearance As VB6AppearanceConstants
        Get
            Return _appearance
        End Get
        Set(value As VB6AppearanceConstants)
            If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then VB6Errors.InvalidPropertyValue(Nothing)
            If _appearance <> value Then
                _appearance = value
                SetBorderStyle()
            End If
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(False)> _
    Public Property AutoRedraw As Boolean
        Get
            Return _AutoRedraw
        End Get
        Set(value As Boolean)
            ' Only the flag changes here. An existing buffer stays and keeps being painted until
            ' RenderPicture discards it. With the flag on, the next graphics call creates a
            ' buffer.
            _AutoRedraw = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="AutoScaleMode"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property AutoScaleMode As AutoScaleMode
        Get
            'UserControls always return ScaleDimensions and AutoScaleMode.None
            Return AutoScaleMode.None
        End Get
        Set(value As AutoScaleMode)
            'do nothing (allowed only for compatibility with Designer)
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(False), _
     Localizable(True)> _
    Public Overloads Overrides Property AutoSize As Boolean
        Get
            Return _autoSize
        End Get
        Set(value As Boolean)
            _autoSize = value
            'restore the picture in case this is a switch from False to True
            RenderPicture(True)
        End Set
    End Property

    Public Overrides Property BackColor As Color Implements IVB6GraphicsSupport.BackColor
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Color)
            ' At run time a new BackColor clears the drawing through Cls. That also resets the
            ' current point and, with AutoRedraw on, wipes the buffer.
            MyBase.BackColor = value
            'a change in the back color causes a clear graphics
            ' (this is largely undocumented behavior but it proved to exist)
            If Not (VB6Utils.IsDesignMode OrElse VB6Utils.ControlIsInitializing(Me)) Then Cls()
        End Set
    End Property

    <DefaultValue(ImageLayout.None)> _
    Public Overloads Property BackgroundImageLayout As System.Windows.Forms.ImageLayout
        Get
            Return _backgroundImageLayout
        End Get
        Set(value As System.Windows.Forms.ImageLayout)
            _backgroundImageLayout = value
            'no need to redraw the image if it has beem resized
            Dim savedValue As Boolean = AutoRedraw
            ' AutoRedraw is turned off around RenderPicture so the picture is not drawn into the
            ' buffer.
            AutoRedraw = False
            RenderPicture()
            AutoRedraw = savedValue
        End Set
    End Property

    <Category("Appearance"), _
     Localizable(True)> _
    Public Property BorderStyle As VB6BorderStyleConstants
        Get
            Return _borderStyle
        End Get
        Set(value As VB6BorderStyleConstants)
            If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then _
                VB6Errors.InvalidPropertyValue(Nothing)
            _borderStyle = value
            'apply new border style to MyBase
            SetBorderStyle()
        End Set
    End Property

    ''' <summary>
    ''' The bound value is the picture. Incoming values are converted to an Image, so a change in
    ''' the bound field goes through the Picture setter and clears the drawing.
    ''' </summary>
    Private Property boundValue As Object Implements IVB6BoundControl.BoundValue
        Get
            Return Picture
        End Get
        Set(value As Object)
            Me.Picture = VB6Utils.ValueToBoundProperty(Of Drawing.Image)(value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     Obsolete("A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção.")> _
     <VB6Annotation(WarningID:=VB6WarningID.ClipControls)> _
    Public Property ClipControls As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            ' Only the unsupported value is reported; assigning False is accepted and ignored.
            If value Then VB6Errors.UnsupportedMember(Me, "A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção.")
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="Container"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_intlmembers/*[@name="CurrentX"]/*' file="IntlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CurrentX As Single Implements IVB6GraphicsSupport.CurrentX
        Get
            Return _CurrentX
        End Get
        Set(value As Single)
            _CurrentX = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_intlmembers/*[@name="CurrentY"]/*' file="IntlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CurrentY As Single Implements IVB6GraphicsSupport.CurrentY
        Get
            Return _CurrentY
        End Get
        Set(value As Single)
            _CurrentY = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="DataChanged"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return _DataChanged
        End Get
        Set(value As Boolean)
            _DataChanged = value
        End Set
    End Property

    <Category("Data"), _
     DefaultValue("")> _
    Public Property DataField As String Implements IVB6BoundControl.DataField
        Get
            Return _dataField
        End Get
        Set(value As String)
            _dataField = VB6Support.FixNullString0(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="DataFormat"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            If _dataFormat Is Nothing Then _dataFormat = New VB6StdDataFormat
            Return _dataFormat
        End Get
        Set(value As VB6StdDataFormat)
            _dataFormat = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="DataFormatValues"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DefaultValue("")> _
    Public Property DataFormatValues As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return _dataFormatValues
        End Get
        Set(value As String)
            _dataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="DataMember"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Category("Data"), _
     DefaultValue("")> _
    Public Property DataMember As String Implements IVB6BoundControl.DataMember
        Get
            Return _dataMember
        End Get
        Set(value As String)
            _dataMember = VB6Support.FixNullString0(value)
            VB6Utils.SetRealDataSource(Me, RealDataSource, DataSource, DataMember)
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="DataSource"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Category("Data"), _
     DefaultValue(GetType(Object), Nothing), _
     Editor(GetType(DataSourceEditor), GetType(UITypeEditor)), _
     TypeConverter(GetType(DataSourceConverter))> _
    Public Property DataSource As Object Implements IVB6BoundControl.DataSource
        Get
            Return _dataSource
        End Get
        Set(value As Object)
            _dataSource = value
            VB6Utils.SetRealDataSource(Me, RealDataSource, DataSource, DataMember)
        End Set
    End Property

    'reserved for internal use
    Friend ReadOnly Property DDEHelper As DDEHelper
        Get
            ' Created on first use, so a control that never touches the DDE members has no helper.
            If _ddeHelper Is Nothing Then _ddeHelper = New DDEHelper(Me)
            Return _ddeHelper
        End Get
    End Property

    <Category("Behavior"), DefaultValue(False)> _
    Public Overloads Property DoubleBuffered() As Boolean
        Get
            Return MyBase.DoubleBuffered
        End Get
        Set(value As Boolean)
            MyBase.DoubleBuffered = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="DragIcon"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <DefaultValue(GetType(Icon), Nothing), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0)> _
   Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(value As Bitmap)
            _DragIcon = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="DragMode"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <DefaultValue(VBRUN.DragModeConstants.vbManual)> _
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="DrawMode"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <DefaultValue(VBRUN.DrawModeConstants.vbCopyPen), _
     VB6Annotation(WarningID:=VB6WarningID.DrawMode)> _
    Public Property DrawMode As VBRUN.DrawModeConstants Implements IVB6GraphicsSupport.DrawMode
        Get
            Return _DrawMode
        End Get
        Set(value As VBRUN.DrawModeConstants)
            _DrawMode = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_intlmembers/*[@name="DrawStyle"]/*' file="IntlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Category("Behavior"), _
     DefaultValue(VBRUN.DrawStyleConstants.vbSolid)>
    Public Property DrawStyle As VBRUN.DrawStyleConstants Implements IVB6GraphicsSupport.DrawStyle
        Get
            Return _DrawStyle
        End Get
        Set(value As VBRUN.DrawStyleConstants)
            _DrawStyle = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_intlmembers/*[@name="DrawWidth"]/*' file="IntlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Category("Behavior"), _
     DefaultValue(1S)> _
    Public Property DrawWidth As Short Implements IVB6GraphicsSupport.DrawWidth
        Get
            Return _drawWidth
        End Get
        Set(value As Short)
            If value < 1 Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            _drawWidth = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_intlmembers/*[@name="FillColor"]/*' file="IntlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Category("Behavior"), _
     DefaultValue(GetType(Color), "Black"), _
     Localizable(True)> _
    Public Property FillColor As Color Implements IVB6GraphicsSupport.FillColor
        Get
            Return _FillColor
        End Get
        Set(value As Color)
            _FillColor = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_intlmembers/*[@name="FillStyle"]/*' file="IntlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Category("Behavior"), _
     DefaultValue(VBRUN.FillStyleConstants.vbFSTransparent)> _
    Public Property FillStyle As VBRUN.FillStyleConstants Implements IVB6GraphicsSupport.FillStyle
        Get
            Return _FillStyle
        End Get
        Set(value As VBRUN.FillStyleConstants)
            _FillStyle = value
        End Set
    End Property

    Public Overrides Property Font As Font Implements IVB6GraphicsSupport.Font
        Get
            Return MyBase.Font
        End Get
        Set(value As Font)
            MyBase.Font = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="FontBold"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property FontBold As Boolean
        Get
            Return Font.Bold
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="FontItalic"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property FontItalic As Boolean
        Get
            Return Font.Italic
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(value As String)
            ' A new Font is created that keeps the size and style. Assigning the current name does
            ' nothing.
            If value <> FontName Then MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="FontSize"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(value As Single)
            If value <> FontSize Then MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="FontStrikethru"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property FontStrikethru As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), _
     Obsolete("A propriedade FontTransparent não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção."), _
     VB6Annotation(WarningID:=VB6WarningID.FontTransparent)> _
    Public Property FontTransparent As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
            If Not value Then VB6Errors.UnsupportedMember(Me, "A propriedade FontTransparent não é suportada e sempre retorna True. Atribuir um valor diferente dispara uma exceção.")
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="FontUnderline"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property FontUnderline As Boolean
        Get
            Return Font.Underline
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    Public Overrides Property ForeColor As Color Implements IVB6GraphicsSupport.ForeColor
        Get
            Return _foreColor
        End Get
        Set(value As Color)
            _foreColor = value 'call to base method causes flicker
        End Set
    End Property

    <Browsable(False), _
     Obsolete("A propriedade HasDC não é suportada e sempre retorna False."), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), _
     VB6Annotation(WarningID:=VB6WarningID.HasDC)> _
    Public ReadOnly Property HasDC As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The HDC stays held until ReleaseHdc. While it is held, the same Graphics cannot be drawn on,
    ''' which is why Point and RenderAutoRedrawGraphics release and reacquire it. The reacquired
    ''' handle may differ, so read hDC again after those calls.
    ''' </summary>
    <Browsable(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), _
     VB6Annotation(WarningID:=VB6WarningID.hDC)> _
  Public ReadOnly Property hDC As Integer
        Get
            'Lazily create hDC property when requested
            If _hDC = 0 Then
                _hDCGraphics = AllocateGraphics()
                _hDC = _hDCGraphics.GetHdc.ToInt32
            End If
            Return _hDC
        End Get
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Category("Help"), _
     DefaultValue(0), _
     Localizable(True)> _
    Public Property HelpContextID As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(value As Integer)
            _HelpContextID = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="hWnd"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_intlmembers/*[@name="Image"]/*' file="IntlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    ''' <summary>
    ''' Forces AutoRedraw just long enough to make sure a buffer exists, then copies it into a new
    ''' bitmap. Every read allocates a bitmap that the caller receives, and the buffer stays
    ''' allocated afterwards. Design mode returns Nothing.
    ''' </summary>
    <Browsable(False), _
         DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Image As Drawing.Image Implements IVB6GraphicsSupport.Image
        Get
            If VB6Utils.IsDesignMode Then Return Nothing
            Dim prevAutoRedraw As Boolean = AutoRedraw
            AutoRedraw = True
            Dim gr As Graphics = AllocateGraphics()
            Dim bmp As New Bitmap(AutoRedrawRect.Width, AutoRedrawRect.Height, gr)
            Using memGraph As Graphics = Graphics.FromImage(bmp)
                APIWrappers.CopyGraphics(gr, memGraph, AutoRedrawRect)
            End Using
            AutoRedraw = prevAutoRedraw
            Return bmp
        End Get
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="Index"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="LinkItem"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Category("DDE"), _
     DefaultValue("")> _
    Public Property LinkItem As String
        Get
            Return DDEHelper.LinkItem
        End Get
        Set(value As String)
            DDEHelper.LinkItem = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="LinkMode"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Category("DDE"), _
     DefaultValue(0S)> _
    Public Property LinkMode As Short
        Get
            Return DDEHelper.LinkMode
        End Get
        Set(value As Short)
            DDEHelper.LinkMode = CType(value, VBRUN.LinkModeConstants)
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="LinkTimeout"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Category("DDE"), _
     DefaultValue(50S)> _
    Public Property LinkTimeout As Short
        Get
            Return DDEHelper.LinkTimeout
        End Get
        Set(value As Short)
            DDEHelper.LinkTimeout = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="LinkTopic"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Category("DDE"), _
     DefaultValue("")> _
    Public Property LinkTopic As String
        Get
            Return DDEHelper.LinkTopic
        End Get
        Set(value As String)
            DDEHelper.LinkTopic = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="MouseIcon"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DefaultValue(GetType(Icon), Nothing), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0)> _
    Public Property MouseIcon As Icon
        Get
            Return _mouseIcon
        End Get
        Set(value As Icon)
            'apply icon if necessary
            VB6Utils.SetMouseCursor(Me, CType(_mousePointer, Integer), value)
            ' The cursor is applied using the stored MousePointer before the icon is stored.
            ' MousePointer does the same with the stored icon.
            _mouseIcon = value
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="MousePointer"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DefaultValue(VBRUN.MousePointerConstants.vbDefault)> _
    Public Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(value As VBRUN.MousePointerConstants)
            'apply cursor immediately
            VB6Utils.SetMouseCursor(Me, CType(value, Integer), _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    Public Shadows Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    '(used by some internal library code)
    <Browsable(False), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject As UserControl
        Get
            Return Me
        End Get
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="OLEDragMode"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Category("Behavior"), DefaultValue(VBRUN.OLEDragConstants.vbOLEDragManual)> _
    <Localizable(True)> _
    Public Property OLEDragMode As VBRUN.OLEDragConstants
        Get
            Return _oleDragMode
        End Get
        Set(value As VBRUN.OLEDragConstants)
            VB6Utils.SetOLEDragMode(Me, value, _oleDragMode, AddressOf Control_MouseMove)
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="OLEDropMode"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Category("Behavior"), DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone)> _
    <Localizable(True)> _
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' AllowDrop follows the mode, so no drag events arrive while the mode is
            ' vbOLEDropNone.
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="Picture"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0)> _
    Public Overloads Property Picture As Drawing.Image Implements IVB6GraphicsSupport.Picture
        Get
            Return BackgroundImage
        End Get
        Set(value As Drawing.Image)
            'VB6 FEATURE: a Resize event is always raised when setting this propertym
            '   even if the assigned value is Nothing and the current value is Nothing,
            '   and also if AutoSize is False
            _paintEventFired = False
            'NOTE: assigning a value to BackgroundImage can fire the Change event on MyBase
            BackgroundImage = value
            'VB6 FEATURE: the picturebox background is always cleared when setting
            '   the Picture property, also if no image is present
            ClearGraphics(False)
            ' ClearGraphics ends with a synchronous Refresh. A repaint is queued here only when
            ' that Refresh produced no Paint dispatch, which is always the case with AutoRedraw
            ' on.
            If Not _paintEventFired Then InvalidateMe()
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_intlmembers/*[@name="PrintFont"]/*' file="IntlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property PrintFont As Font
        Get
            Return If(_printFont Is Nothing, Font, _printFont)
        End Get
        Set(value As Font)
            If _printFont IsNot value Then
                VB6SpecialMethods.SetNothing6(_printFont)
                ' Storing Nothing when the value is the control font keeps PrintFont tied to Font,
                ' so later Font changes show through.
                _printFont = If(value IsNot Font, value, Nothing)
            End If
        End Set
    End Property

    Private Property RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return _RealDataSource
        End Get
        Set(value As IVB6DataSource)
            _RealDataSource = value
        End Set
    End Property

    <Browsable(True), _
     Category("Appearance"), _
     DefaultValue(False), _
     Localizable(True), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    <Category("Scale")> _
  Public Property ScaleHeight As Single
        Get
            Return ClientRectangle.Height * _ratioY
        End Get
        Set(value As Single)
            ' Same rule as ScaleWidth, applied to the client height.
            If value <> ScaleHeight Then
                SetUserScaleMode()
                _ratioY = value / ClientRectangle.Height
                _saveScaleHeight = value
            End If
        End Set
    End Property

    <Category("Scale"), _
         DefaultValue(0.0!)> _
    Public Property ScaleLeft As Single
        Get
            Return _scaleLeft
        End Get
        Set(value As Single)
            ' Assigning the current value leaves ScaleMode alone. A different value switches to
            ' vbUser first, and that switch keeps the current ratio, so only the origin moves.
            If value <> ScaleLeft Then
                'setting this property changes ScaleMode to vbUser
                SetUserScaleMode()
                _scaleLeft = value
            End If
        End Set
    End Property

    <Category("Scale"), _
         DefaultValue(VBRUN.ScaleModeConstants.vbTwips)> _
    Public Property ScaleMode As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return _scaleMode
        End Get
        Set(value As VBRUN.ScaleModeConstants)
            SetUserScaleMode(value)
        End Set
    End Property

    <Category("Scale"), _
     DefaultValue(0.0!)> _
    Public Property ScaleTop As Single
        Get
            Return _scaleTop
        End Get
        Set(value As Single)
            If value <> ScaleTop Then
                'setting this property changes ScaleMode to vbUser
                SetUserScaleMode()
                _scaleTop = value
            End If
        End Set
    End Property

    <Category("Scale")> _
    Public Property ScaleWidth As Single
        Get
            Return ClientRectangle.Width * _ratioX
        End Get
        Set(value As Single)
            ' Only a changed value switches ScaleMode to vbUser. The ratio is the new width over
            ' the client width: 1000 over 200 pixels gives 5 units per pixel, and a negative value
            ' flips the X axis.
            If value <> ScaleWidth Then
                SetUserScaleMode()
                _ratioX = value / ClientRectangle.Width
                _saveScaleWidth = value
            End If
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="ToolTipText"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

#Disable Warning BC42102 ' XML comment is not well-formed
    ''' <include path='_ctlmembers/*[@name="Top"]/*' file="CtlMembers.Xml" />
#Enable Warning BC42102 ' XML comment is not well-formed
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Return all transparent controls
    ''' </summary>
    Protected Friend Property TransparentControls As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
        Get
            Return VB6Utils.GetTransparentControls(_transparentControls, Controls)
        End Get
        Set(value As List(Of IVB6TransparentControl))
            _transparentControls = value
        End Set
    End Property

    <Category("Help"), _
     DefaultValue(0), _
     Localizable(True)> _
    Public Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

#End Region

End Class ' PictureBox
