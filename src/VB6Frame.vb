' Wraps a Windows Forms GroupBox so it can stand in for the classic VB "VB.Frame" control. Classic
' property names are mapped onto GroupBox state, and position, size, tooltip, help, container and
' drag work is handed to shared VB6Utils helpers, with the control passing itself in. Each
' overridden On* handler calls the base class first and then forwards to VB6EventDispatcher or a
' VB6Utils dispatch helper, which raises the classic-style events declared here. Adding or
' removing a child Image or Label clears a cached list of transparent controls, and OnPaint draws
' those controls after the GroupBox has drawn itself. Coordinate conversion always works from
' twips.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Imports VBLibrary.VBRUN

Imports VBLibrary.Events

''' <summary>
''' DefaultEvent makes Click the event the designer opens first. The VB6Object attribute records the
''' classic type name "VB.Frame", Caption as the default member, and the default BackColor and
''' ForeColor as a text list.
''' </summary>
<DefaultEvent("Click")>
<System.Drawing.ToolboxBitmap(GetType(GroupBox))>
<ToolboxItem(True)>
<VB6Object("VB.Frame", DefaultMember:="Caption", DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012")>
Public Class VB6Frame
    Inherits GroupBox
    Implements IVB6Component, IVB6Control, IVB6ControlContainer, IClassicDragDrop

#Region "Events"

    ''' <summary>
    ''' Shadows GroupBox.Click, so handlers attached through this type receive the classic-style
    ''' event. OnMouseClick raises it by name through VB6EventDispatcher.Raise.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler
    Public Event DblClick As VB6EventHandler
    ''' <summary>
    ''' DragDrop and DragOver also satisfy IClassicDragDrop, so code that holds the interface
    ''' subscribes to these same events.
    ''' </summary>
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

#End Region

#Region "Private fields"

    Private _DragIcon As Bitmap
    Private _HelpContextID As Integer
    Private _WhatsThisHelpID As Integer
    ''' <summary>
    ''' The DragMode setter never assigns this field directly. It passes the field to
    ''' VB6Utils.SetDragMode together with the new value.
    ''' </summary>
    Private _dragMode As VBRUN.DragModeConstants
    Private _mouseIcon As Icon
    Private _mousePointer As VBRUN.MousePointerConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _scaleMode As ScaleModeConstants = ScaleModeConstants.vbTwips
    ''' <summary>
    ''' Cache behind TransparentControls. ControlAdded_Handler resets it to Nothing whenever a
    ''' VB6Image or VB6Label child is added or removed.
    ''' </summary>
    Private _transparentControls As List(Of IVB6TransparentControl)

#End Region

#Region "Public properties"

    ''' <summary>
    ''' Only the 3D look exists. Reads always return ThreeD, and the Obsolete attribute makes every
    ''' compiled use of the property show a warning.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.Appearance)>
    Public Property Appearance As VB6AppearanceConstants
        Get
            Return VB6AppearanceConstants.ThreeD
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            ' Assigning ThreeD again is accepted silently; any other value is reported through
            ' VB6Errors.UnsupportedMember.
            If value <> VB6AppearanceConstants.ThreeD Then VB6Errors.UnsupportedMember(Me, "A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção.")
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("Atribuições a propriedade BorderStyle podem causar erros de execução.")>
    <VB6Annotation(WarningID:=VB6WarningID.Frame_BorderStyle)>
    Public Property BorderStyle As VB6BorderStyleConstants
        Get
            ' The frame always reports a FixedSingle border, whatever was assigned earlier.
            Return VB6BorderStyleConstants.FixedSingle
        End Get
        Set(ByVal value As VB6BorderStyleConstants)
            If value <> VB6BorderStyleConstants.FixedSingle Then VB6Errors.UnsupportedMember(Me, "Atribuições a propriedade BorderStyle podem causar erros de execução.")
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Caption As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            ' The incoming string is passed through VB6Support.FixNullString0 before it is
            ' compared, so the comparison and the stored text use the normalized value.
            value = VB6Support.FixNullString0(value)
            ' An unchanged caption skips both the assignment and the repaint below.
            If Me.Text <> value Then
                Me.Text = value
                ' Refresh repaints at once instead of waiting for the next queued paint, so the
                ' new caption is visible immediately.
                Me.Refresh()
            End If
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção.")>
    <VB6Annotation(WarningID:=VB6WarningID.ClipControls)>
    Public Overloads Property ClipControls As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' False is accepted silently; only True is reported as unsupported. Reads always
            ' return False.
            If value Then VB6Errors.UnsupportedMember(Me, "A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção.")
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            ' Container is resolved and changed by VB6Utils rather than through the Parent of the
            ' base class.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <DefaultValue(GetType(Icon), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(ByVal value As Bitmap)
            ' The bitmap is stored as given, with no copy or check. The VB6BinaryProperty
            ' attribute above describes its binary storage format.
            _DragIcon = value
        End Set
    End Property

    <DefaultValue(0)>
    Public Property DragMode As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal value As DragModeConstants)
            ' Control_MouseMoveDD is handed to SetDragMode as the mouse-move callback used for
            ' automatic dragging.
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontBold As Boolean
        Get
            Return Me.Font.Bold
        End Get
        Set(ByVal value As Boolean)
            ' The four style setters each name one FontStyle flag for VB6Utils.SetVB6FontStyle, so
            ' a change to one flag goes through the same helper.
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontItalic As Boolean
        Get
            Return Me.Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal value As String)
            ' A Font cannot be changed in place, so a new one is built that keeps the current size
            ' and style. For example, an 8.25 point bold Arial renamed to "Tahoma" becomes an 8.25
            ' point bold Tahoma. An equal name skips the rebuild.
            If value <> FontName Then MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal value As Single)
            ' Same pattern as FontName: a new Font with the current name and style, built only
            ' when the size actually differs.
            If value <> FontSize Then MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontStrikethru As Boolean
        Get
            Return Me.Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontUnderline As Boolean
        Get
            Return Me.Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height As Single Implements IVB6Control.Height
        Get
            ' The Single Height shadows the Integer Height of the base class. Conversion between
            ' classic units and pixels is left to the generic VB6Utils getters and setters, as
            ' with Left, Top and Width.
            Return VB6Utils.GetHeight(Of VB6Frame)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Of VB6Frame)(Me, value)
        End Set
    End Property

    <Category("Help")>
    <DefaultValue(0)>
    <Localizable(True)>
    Public Property HelpContextID As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal value As Integer)
            ' Stored only. ShowWhatsThis and OnHelpRequested pass it to VB6Utils together with
            ' WhatsThisHelpID.
            _HelpContextID = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            ' The window handle is exposed as an Integer through VB6Utils.GetControlHandle, not as
            ' the IntPtr Handle of the base class.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            ' The control-array index is read-only here and comes from VB6Utils.GetControlIndex.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Of VB6Frame)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Of VB6Frame)(Me, value)
        End Set
    End Property

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <DefaultValue(GetType(Icon), Nothing)>
    <Browsable(False)>
    Public Property MouseIcon As Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As Icon)
            ' The cursor is applied from the stored pointer plus the new icon before the icon is
            ' saved. MousePointer mirrors this, so each setter combines its new value with the
            ' other's current value.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    <Browsable(False)>
    <DefaultValue(0)>
    Public Property MousePointer As MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As MousePointerConstants)
            ' The new pointer is paired with the icon already stored, then the pointer is saved.
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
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

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject As GroupBox
        Get
            ' Returns the control itself typed as GroupBox, giving callers the plain Windows Forms
            ' view of the control.
            Return Me
        End Get
    End Property

    <Category("Behavior")>
    <DefaultValue(0)>
    <Localizable(True)>
    Public Property OLEDropMode As OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal value As OLEDropConstants)
            ' Any nonzero mode turns on AllowDrop, and 0 turns it off. While AllowDrop is off, the
            ' OnDrag* overrides below receive no drag events, so the OLE events are never raised.
            _oleDropMode = value
            AllowDrop = value <> 0
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(True)>
    <Category("Appearance")>
    <DefaultValue(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Localizable(True)>
    Public Shadows Property RightToLeft As Boolean
        Get
            ' Exposed as a Boolean instead of the RightToLeft enum of the base class; VB6Utils
            ' converts in both directions.
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Private, and reachable only through IVB6ControlContainer. Reads always return twips and
    ''' assignments are discarded, so ScaleX and ScaleY here always start from twips.
    ''' </summary>
    Private Property ScaleMode As ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return ScaleModeConstants.vbTwips
        End Get
        Set(ByVal value As ScaleModeConstants)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Of VB6Frame)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Of VB6Frame)(Me, value)
        End Set
    End Property

#End Region

#Region "Protected properties"

    Protected Friend Property TransparentControls As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
        Get
            ' The cached list and the live Controls collection both go to
            ' VB6Utils.GetTransparentControls, which supplies the list callers see.
            Return VB6Utils.GetTransparentControls(_transparentControls, MyBase.Controls)
        End Get
        Set(ByVal value As List(Of IVB6TransparentControl))
            _transparentControls = value
        End Set
    End Property

#End Region

#Region "Public properties"

    <Category("Help")>
    <DefaultValue(0)>
    <Localizable(True)>
    Public Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Of VB6Frame)(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Of VB6Frame)(Me, value)
        End Set
    End Property

#End Region

#Region "Public methods"

    ''' <summary>
    ''' With no argument, the action defaults to vbBeginDrag.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As DragConstants = DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Overloads the parameterless Invalidate only so it can also satisfy
    ''' IVB6ControlContainer.Invalidate.
    ''' </summary>
    Public Overloads Sub Invalidate() Implements IVB6ControlContainer.Invalidate
        MyBase.Invalidate()
    End Sub

    ''' <summary>
    ''' Omitted top, width and height default to Single.MinValue and are passed through unchanged to
    ''' VB6Utils.Move.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Of VB6Frame)(Me, left, top, width, height)
    End Sub

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Both widening operators let a frame be assigned to and from VB6Variant without an explicit
    ''' cast; the conversion is done by VB6Variant.
    ''' </summary>
    Public Shared Widening Operator CType(obj As VB6Frame) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Frame)(obj)
    End Operator

    Public Shared Widening Operator CType(var As VB6Variant) As VB6Frame
        Return VB6Variant.ConvertToType(Of VB6Frame)(var)
    End Operator

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        ' The application help file comes from VB6Methods.App6, and the window Handle is passed
        ' alongside both help IDs.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region

#Region "Protected methods"

    ''' <summary>
    ''' Returns a new Graphics from CreateGraphics. The caller owns it and must return it through
    ''' ReleaseGraphics, as OnPaint does.
    ''' </summary>
    Protected Function AllocateGraphics(Optional ByVal defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        Return CreateGraphics()
    End Function

    Protected Sub ReleaseGraphics(ByVal gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        ' Disposes the Graphics, so it must not be used after this call.
        gr.Dispose()
    End Sub

#End Region

#Region "Internal methods"

    Friend Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        ' Converts a pixel count into the frame's own scale. toScale stays at -1 and fromScale is
        ' vbPixels, so VB6Utils converts pixels to twips here.
        Return ScaleX(x, ScaleModeConstants.vbPixels)
    End Function

    Friend Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return ScaleY(y, ScaleModeConstants.vbPixels)
    End Function

    Private Function ScaleX(ByVal width As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        ' DesignMode and the fixed twips ScaleMode are passed with the value, and -1 in either
        ' scale argument is passed through for VB6Utils to interpret.
        Return VB6Utils.ScaleX(DesignMode, ScaleMode, width, fromScale, toScale)
    End Function

    Private Function ScaleY(ByVal height As Single, Optional fromScale As Integer = -1, Optional toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        Return VB6Utils.ScaleY(DesignMode, ScaleMode, height, fromScale, toScale)
    End Function

    Friend Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        ' CInt rounds half to even. If ScaleX returns 20.5 pixels, the result is 20; if it returns
        ' 21.5, the result is 22.
        Return CInt(ScaleX(x, toScale:=ScaleModeConstants.vbPixels))
    End Function

    Friend Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        Return CInt(ScaleY(y, toScale:=ScaleModeConstants.vbPixels))
    End Function

#End Region

#Region "Protected methods"

    ''' <summary>
    ''' The base handler runs first, so standard DragDrop subscribers see the drop before the
    ''' classic OLEDragDrop dispatch.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' Windows Forms gives DragLeave only a plain EventArgs. A DragEventArgs is therefore built
        ' so that the leave notice goes through the same dispatch as enter and over, tagged
        ' vbLeave.
        Dim e2 As System.Windows.Forms.DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(e2, DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base handler, and with it the standard HelpRequested event, runs only when
        ' VB6Utils.ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' Click is raised after the base OnMouseClick, so standard MouseClick handlers run first.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The three mouse overrides share one VB6Utils helper and differ only by the event name
        ' they pass.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        ' VB6Utils is told the pointer has left after the base MouseLeave handling has run.
        VB6Utils.NotifyMouseLeave(Me)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' The base class paints the border and caption first, so lightweight controls drawn
        ' afterwards appear on top of them.
        MyBase.OnPaint(e)
        ' e.Graphics is passed in, but AllocateGraphics returns a separate Graphics from
        ' CreateGraphics, which ReleaseGraphics disposes after drawing.
        Dim gr = AllocateGraphics(e.Graphics)
        VB6Utils.RefreshLightweightControls(Me, gr)
        ReleaseGraphics(gr)
    End Sub

#End Region

#Region "Private methods"

    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Called on mouse move once SetDragMode has registered it. The current mouse arguments go
        ' to VB6Utils.CheckAutomaticDrag with Nothing as the third argument.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Handles both ControlAdded and ControlRemoved. Only VB6Image and VB6Label children clear the
    ''' cache, so the next read of TransparentControls passes Nothing to GetTransparentControls
    ''' together with the current Controls collection.
    ''' </summary>
    Private Sub ControlAdded_Handler(ByVal sender As Object, ByVal e As ControlEventArgs) Handles MyBase.ControlAdded, MyBase.ControlRemoved
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then
            _transparentControls = Nothing
        End If
    End Sub

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        ' Every drop goes through VB6Utils.DispatchOLEDragDropEvent.
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As DragOverConstants)
        ' Enter, over and leave all pass through here, and the state value tells
        ' VB6Utils.DispatchOLEDragOverEvent which phase of the drag is taking place.
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

#End Region

End Class
