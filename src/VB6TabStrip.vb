' Wraps a Windows Forms TabControl so that code written against a classic tab strip can keep using
' its members, constants and events. Classic properties such as Placement, Style, TabWidthStyle,
' MultiRow and ShowTips are translated into Alignment, Appearance, SizeMode, Multiline and
' ShowToolTips. Input, focus, drag and validation overrides call the base handler first and then
' forward to VB6Utils or the event dispatchers by event name. Two flags are shared across members:
' ObjectIsInitializing makes TabFixedWidth and TabFixedHeight only store twip values until EndInit
' replays them into ItemSize, and IgnoreClickEvents mutes BeforeClick and Click. The
' _transparentControls cache is cleared whenever an image or label child is added or removed, and
' is rebuilt on the next paint.
Imports System.Windows.Forms
Imports VBLibrary.Events
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing
Imports System.ComponentModel
Imports Microsoft.Win32

''' <summary>
''' The TranslateProperties pairs match the wrapper properties HotTracking, MultiRow and ShowTips
''' below, which forward to HotTrack, Multiline and ShowToolTips. IgnoreMembers is a pattern
''' covering the members under Tabs.
''' </summary>
<VB6ObjectAttribute("MSComctlLib.TabStrip", _
    TranslateProperties:="HotTracking=HotTrack,MultiRow=Multiline,ShowTips=ShowToolTips", _
    IgnoreMembers:="Tabs\..+", DefaultPropertyValues:="SizeMode=1,ShowToolTips=True")> _
<DefaultEventAttribute("Click")> _
<ToolboxItemAttribute(True)> _
<ToolboxBitmapAttribute(GetType(TabControl))> _
Public Class VB6TabStrip
    Inherits TabControl
    Implements IVB6Control, ISupportInitialize, IVB6CopyProperties, IVB6ControlContainer, IClassicDragDrop

    Private _DragIcon As System.Drawing.Bitmap
    Private _HelpContextID As Integer
    Private _WhatsThisHelpID As Integer
    ''' <summary>
    ''' Starts True, so the TabFixed setters only record twip values while the designer code runs.
    ''' EndInit clears it at run time, and after that the setters and getters work through ItemSize.
    ''' </summary>
    Protected Friend ObjectIsInitializing As Boolean = True
    ''' <summary>
    ''' When True, OnDeselecting skips BeforeClick and OnSelectedIndexChanged skips Click. The
    ''' SelectedItem setter's re-select path does not check this flag.
    ''' </summary>
    Friend IgnoreClickEvents As Boolean

    ''' <summary>
    ''' Handlers receive a Short by reference. Leaving it nonzero cancels the pending tab change in
    ''' OnDeselecting, and stops Click in the SelectedItem re-select path.
    ''' </summary>
    Public Event BeforeClick As VB6ByrefShortEventHandler
    ''' <summary>
    ''' These Shadows declarations hide the TabControl events of the same name. They are raised by
    ''' name through the dispatchers from the overrides below, not by the base class.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler
    Public Shadows Event DblClick As VB6EventHandler
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Shadows Event GotFocus As VB6EventHandler
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Public Shadows Event LostFocus As VB6EventHandler
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' Ignores defaultGraphics and creates a new Graphics for the control on every call. Each
    ''' result must be handed to ReleaseGraphics, which disposes it.
    ''' </summary>
    Protected Function AllocateGraphics(Optional ByVal defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        Return Me.CreateGraphics()
    End Function

    ''' <summary>
    ''' Does nothing, because ObjectIsInitializing is already True from construction. A later call
    ''' does not set it back to True.
    ''' </summary>
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    ''' <summary>
    ''' Attached to each TabPage's MouseLeave by RegisterItemEvents, so leaving a page reports a
    ''' mouse-leave for the strip as a whole.
    ''' </summary>
    Private Sub Control_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        VB6Utils.NotifyMouseLeave(Me)
    End Sub

    ''' <summary>
    ''' Passed to VB6Utils.SetDragMode by the DragMode setter, which decides when this handler is
    ''' attached. Each mouse move is then checked for the start of an automatic drag.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Handles both ControlAdded and ControlRemoved. Only VB6Image and VB6Label children drop the
    ''' cache, and the TransparentControls getter rebuilds it from Controls. Other child types leave
    ''' it as it is.
    ''' </summary>
    Private Sub ControlAdded_Handler(ByVal sender As Object, ByVal e As ControlEventArgs) Handles Me.ControlAdded, Me.ControlRemoved
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then
            _transparentControls = Nothing
        End If
    End Sub

    ''' <summary>
    ''' DirectCast throws if control is a non-null object of another type; Nothing passes the cast
    ''' and is skipped by the test. Tabs are appended to whatever this strip already holds, because
    ''' nothing is removed first. Key and Caption are passed to Add, so the generic copy excludes
    ''' them, along with Width and Height. The page size is then copied directly from
    ''' tab.Object.Size.
    ''' </summary>
    Public Sub CopyFrom(ByVal control As Object) Implements IVB6CopyProperties.CopyFrom
        Dim src As VB6TabStrip = DirectCast(control, VB6TabStrip)
        If src IsNot Nothing Then
            VB6Utils.CopyProperties(src, Me)
            ImageList = src.ImageList
            For Each tab As VB6Tab In src.Tabs
                Dim tab2 As VB6Tab = Me.Tabs.Add(, tab.Key, tab.Caption, 0)
                VB6Utils.CopyProperties(tab, tab2, "Key", "Caption", "Width", "Height")
                tab2.Image = tab.Image
                tab2.Object.Size = tab.Object.Size
            Next
        End If
    End Sub

    ''' <summary>
    ''' Marked Obsolete with a warning annotation. The body only reports the member through
    ''' VB6Errors.UnsupportedMember and changes no selection.
    ''' </summary>
    <ObsoleteAttribute("O método DeselectAll não é suportado e sua utilização não resulta em nenhum efeito.")> _
    <VB6Annotation(WarningID:=VB6WarningID.TabStrip_DeselectAll)> _
    Public Sub DeselectAll()
        VB6Errors.UnsupportedMember(Me, "O método DeselectAll não é suportado e sua utilização não resulta em nenhum efeito.")
    End Sub

    ''' <summary>
    ''' With no argument, action defaults to vbBeginDrag.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Runs only at run time. In design mode ObjectIsInitializing stays True, and the TabFixed
    ''' properties keep returning their stored twips.
    ''' </summary>
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        If Not VB6Utils.IsDesignMode Then
            'add the items created at design time, if any 
            If Me.Tabs.Count = 0 Then
                For Each page As TabPage In Me.TabPages
                    Me.Tabs.Add(page)
                Next
            End If
            ' Must come before the two assignments below; while the flag is still True, the
            ' setters would store the value again and return. For example, a stored TabFixedWidth
            ' of 1440 at 15 twips per pixel becomes an ItemSize width of 96.
            ObjectIsInitializing = False
            ' The stored twips go to ItemSize now; a size of 0 leaves the default size.
            TabFixedWidth = _tabFixedWidth
            TabFixedHeight = _tabFixedHeight
        End If
    End Sub

    ''' <summary>
    ''' Converts from pixels to scale -1, which ScaleX passes on together with the fixed twips
    ''' ScaleMode of this container.
    ''' </summary>
    Friend Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        Return ScaleX(x, VBRUN.ScaleModeConstants.vbPixels, -1)
    End Function

    ''' <summary>
    ''' Vertical counterpart of FromPixelsX, using the same fixed twips ScaleMode.
    ''' </summary>
    Friend Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        Return ScaleY(y, VBRUN.ScaleModeConstants.vbPixels, -1)
    End Function

    ''' <summary>
    ''' Overloads exposes the parameterless base Invalidate through IVB6ControlContainer.
    ''' </summary>
    Public Overloads Sub Invalidate() Implements IVB6ControlContainer.Invalidate
        MyBase.Invalidate()
    End Sub

    ''' <summary>
    ''' Only left is required. Each omitted argument keeps the most negative Single as its value,
    ''' which sets it apart from a real coordinate when passed to VB6Utils.Move.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = -3.4028235E+38!, Optional ByVal width As Single = -3.4028235E+38!, Optional ByVal height As Single = -3.4028235E+38!) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' The base call runs first, so any earlier Deselecting handler has already set e.Cancel.
    ''' CShort turns True into -1 and False into 0. An earlier cancel therefore arrives nonzero, and
    ''' because this code only ever sets Cancel to True, a BeforeClick handler cannot undo it. When
    ''' a handler sets nofireclick to 1, the selection stays put, SelectedIndexChanged does not
    ''' follow, and so Click is not raised.
    ''' </summary>
    Protected Overrides Sub OnDeselecting(ByVal e As System.Windows.Forms.TabControlCancelEventArgs)
        MyBase.OnDeselecting(e)
        If Not IgnoreClickEvents Then
            Dim nofireclick As Short = CShort(e.Cancel)
            VB6ByrefShortEventDispatcher.Raise(Me, "BeforeClick", nofireclick)
            If nofireclick <> 0 Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each drag override runs the base handler first, then forwards to the private Process
    ''' helpers, which dispatch the classic OLE drag events.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no DragEventArgs, so an empty one is created to reach the same
        ' dispatcher with the vbLeave state.
        Dim de As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(de, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' Tries the application help file with this control's context and WhatsThis IDs. The base
        ' handler, and so HelpRequested subscribers, run only when VB6Utils.ShowHelp returns
        ' False.
        Dim result As Boolean = VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
        If Not result Then MyBase.OnHelpRequested(e)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Key events are translated and raised by name through VB6Utils after the base class has
        ' raised the standard .NET events.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        ' DblClick is raised from the double-click override, not from the base DoubleClick event.
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Mouse events pass the original MouseEventArgs to DispatchMouseEvent along with the
        ' classic event name.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The base draws the tabs first, so lightweight controls such as VB6Image and VB6Label are
        ' painted on top of them. They use a separate Graphics from AllocateGraphics, which is
        ' disposed right after; e.Graphics itself is not disposed here.
        MyBase.OnPaint(e)
        Dim gr As Graphics = AllocateGraphics(e.Graphics)
        VB6Utils.RefreshLightweightControls(Me, gr)
        ReleaseGraphics(gr)
    End Sub


    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        ' Fires for any change of SelectedIndex, whether by mouse or by code such as the
        ' SelectedItem setter, unless it is design time or IgnoreClickEvents is set.
        If Not VB6Utils.IsDesignMode AndAlso Not IgnoreClickEvents Then
            VB6EventDispatcher.Raise(Me, "Click")
        End If
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' Validation is dispatched after the base Validating handlers, using the same
        ' CancelEventArgs.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' Both conversions are Widening, so the strip and VB6Variant convert implicitly in either
    ''' direction through VB6Variant's helpers.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6TabStrip) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6TabStrip
        Return VB6Variant.ConvertToType(Of VB6TabStrip)(var)
    End Operator

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    ''' <summary>
    ''' Pass True when a tab's page is attached and False when it is detached. AddHandler does not
    ''' check for duplicates, so every True call needs exactly one matching False call; otherwise
    ''' NotifyMouseLeave runs more than once per leave.
    ''' </summary>
    Friend Sub RegisterItemEvents(ByVal vb6item As VB6Tab, ByVal register As Boolean)
        Dim netItem As TabPage = vb6item.Object
        If register Then
            'maps the MouseLeave event of the NetObject into the event of the container
            AddHandler netItem.MouseLeave, AddressOf Control_MouseLeave
        Else
            RemoveHandler netItem.MouseLeave, AddressOf Control_MouseLeave
        End If
    End Sub

    ''' <summary>
    ''' Disposes the object it is given, so it must only receive a Graphics from AllocateGraphics,
    ''' never one owned by a paint event.
    ''' </summary>
    Protected Sub ReleaseGraphics(ByVal gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        gr.Dispose()
    End Sub

    ''' <summary>
    ''' The fromScale and toScale arguments, including -1, are handed on unchanged together with
    ''' DesignMode and the fixed vbTwips ScaleMode.
    ''' </summary>
    Private Function ScaleX(ByVal width As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        Return VB6Utils.ScaleX(Me.DesignMode, IVB6ControlContainer_ScaleMode, width, fromScale, toScale)
    End Function

    ''' <summary>
    ''' Vertical counterpart of ScaleX.
    ''' </summary>
    Private Function ScaleY(ByVal height As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        Return VB6Utils.ScaleY(Me.DesignMode, IVB6ControlContainer_ScaleMode, height, fromScale, toScale)
    End Function

    ''' <summary>
    ''' The Boolean that Focus returns is discarded, so a refused focus request goes unreported.
    ''' </summary>
    Public Sub SetFocus()
        Me.Focus()
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' CInt rounds to the nearest integer, with halves going to the even number. A scaled result of
    ''' 22.5 gives 22 pixels and 23.5 gives 24.
    ''' </summary>
    Friend Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        Return CInt(ScaleX(x, -1, VBRUN.ScaleModeConstants.vbPixels))
    End Function

    ''' <summary>
    ''' Vertical counterpart of ToPixelsX, with the same rounding.
    ''' </summary>
    Friend Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        Return CInt(ScaleY(y, -1, VBRUN.ScaleModeConstants.vbPixels))
    End Function

    ''' <summary>
    ''' By default, position 0 is passed to VB6Utils.ZOrder.
    ''' </summary>
    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements VBLibrary.IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ClientHeight() As Single
        Get
            ' DisplayRectangle is the page area inside the tab headers. Its pixel height is
            ' converted into the container's units.
            Return VB6Utils.FromPixelY(Me, Me.DisplayRectangle.Height, True, False)
        End Get
        Set(ByVal value As Single)
            ' Each Client setter reports a read-only error through VB6Errors and leaves the value
            ' unchanged.
            VB6Errors.ReadOnlyProperty("ClientHeight property is readonly")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ClientLeft() As Single
        Get
            ' Left is already in container units, so only the pixel offset of the display area is
            ' converted before the two are added. The result is the client area's left edge in the
            ' container's coordinates.
            Return Left + VB6Utils.FromPixelX(Me, Me.DisplayRectangle.Left, True)
        End Get
        Set(ByVal value As Single)
            VB6Errors.ReadOnlyProperty("ClientLeft property is readonly")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ClientTop() As Single
        Get
            ' Same as ClientLeft, but vertical: Top plus the converted top offset of the display
            ' area.
            Return Top + VB6Utils.FromPixelY(Me, Me.DisplayRectangle.Top, True, False)
        End Get
        Set(ByVal value As Single)
            VB6Errors.ReadOnlyProperty("ClientTop property is readonly")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ClientWidth() As Single
        Get
            ' Width of the page area, converted from pixels.
            Return VB6Utils.FromPixelX(Me, Me.DisplayRectangle.Width, True)
        End Get
        Set(ByVal value As Single)
            VB6Errors.ReadOnlyProperty("ClientWidth property is readonly")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Container() As Object Implements VBLibrary.IVB6Control.Container
        Get
            ' Reading asks VB6Utils for the container, and writing moves the control into another
            ' one through VB6Utils.ChangeContainer.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    <BrowsableAttribute(False), _
    ObsoleteAttribute("A propriedade DataBindings não é suportada e sempre retorna Nothing."), _
    VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
    Public ReadOnly Property DataBindings() As VB6DataBindings
        Get
            ' Always Nothing, whatever the state of the control.
            Return Nothing
        End Get
    End Property

    <CategoryAttribute("DragDrop"), _
        DefaultValueAttribute(GetType(Icon), Nothing), _
        VB6BinaryPropertyAttribute(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As System.Drawing.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            ' Stored as given. The bitmap is only kept here for the drag-drop interface.
            Return _DragIcon
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            _DragIcon = value
        End Set
    End Property

    ''' <summary>
    ''' The setter never assigns this field itself. It hands the field, the new value and
    ''' Control_MouseMoveDD to VB6Utils.SetDragMode.
    ''' </summary>
    Private _dragMode As VBRUN.DragModeConstants
    <CategoryAttribute("DragDrop"), DefaultValueAttribute(0)> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Height() As Single Implements VBLibrary.IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <CategoryAttribute("Help"), DefaultValueAttribute(0), _
    LocalizableAttribute(True)> _
    Public Property HelpContextID() As Integer Implements VBLibrary.IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal value As Integer)
            _HelpContextID = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property HotTracking() As Boolean
        Get
            ' HotTracking, MultiRow and ShowTips are classic names that read and write HotTrack,
            ' Multiline and ShowToolTips directly.
            Return HotTrack
        End Get
        Set(ByVal Value As Boolean)
            HotTrack = Value
        End Set
    End Property

    <BrowsableAttribute(False), _
        DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer Implements VBLibrary.IVB6Control.hWnd
        Get
            ' The handle comes from VB6Utils.GetControlHandle as an Integer.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' Keeps the wrapper that the getter returns. The base TabControl only ever sees the wrapper's
    ''' inner ImageList.
    ''' </summary>
    Private _imageList As VB6ImageList
    <CategoryAttribute("Behavior"), DefaultValueAttribute(GetType(VB6ImageList), Nothing), LocalizableAttribute(True)> _
    Public Property ImageList() As VB6ImageList
        Get
            Return _imageList
        End Get
        Set(ByVal Value As VB6ImageList)
            _imageList = Value
            If Value IsNot Nothing Then
                MyBase.ImageList = Value.ImageList
            Else
                ' Assigning Nothing clears the base list too, so tab images no longer resolve.
                MyBase.ImageList = Nothing
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements VBLibrary.IVB6Control.Index
        Get
            ' The control array index comes from VB6Utils.GetControlIndex.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property Left() As Single Implements VBLibrary.IVB6Control.Left
        Get
            ' Left, Top, Width and Height are in container units; VB6Utils converts them to and
            ' from pixel bounds.
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    Private _mouseIcon As Icon
    <BrowsableAttribute(False), _
    DefaultValueAttribute(GetType(Icon), Nothing), _
    VB6BinaryPropertyAttribute(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Property MouseIcon() As Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As Icon)
            ' The cursor is applied from the current pointer and the new icon before the field is
            ' stored. MousePointer does the same in the opposite order, so whichever is set last,
            ' the cursor reflects both values.
            VB6Utils.SetMouseCursor(Me, CInt(_mousePointer), value)
            _mouseIcon = value
        End Set
    End Property

    Private _mousePointer As MSComctlLib.MousePointerConstants
    <BrowsableAttribute(False), _
        DefaultValueAttribute(0)> _
    Public Property MousePointer() As MSComctlLib.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As MSComctlLib.MousePointerConstants)
            ' Uses the new pointer with the icon stored earlier.
            VB6Utils.SetMouseCursor(Me, CInt(value), _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property MultiRow() As Boolean
        Get
            Return Me.Multiline
        End Get
        Set(ByVal Value As Boolean)
            Me.Multiline = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), _
        ObsoleteAttribute("A propriedade MultiSelect não é suportada e sempre retorna False. Atribuir True dispara uma exceção."), _
        VB6Annotation(WarningID:=VB6WarningID.TabStrip_MultiSelect)> _
    Public Property MultiSelect() As Boolean
        Get
            ' Always False. Setting False is accepted without effect, and only True is reported as
            ' unsupported.
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                VB6Errors.UnsupportedMember(Me, "A propriedade MultiSelect não é suportada e sempre retorna False. Atribuir True dispara uma exceção.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shadows routes the interface member straight to the base Name.
    ''' </summary>
    Public Shadows Property Name() As String Implements VBLibrary.IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As TabControl
        Get
            ' The strip is itself the TabControl, so NetObject returns the same instance.
            Return Me
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), _
    ObsoleteAttribute("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."), _
    VB6Annotation(WarningID:=VB6WarningID.Object)> _
    Public ReadOnly Property [Object]() As Object
        Get
            ' Returns the same instance as NetObject.
            Return Me
        End Get
    End Property

    Private _oleDropMode As VBRUN.OLEDropConstants
    <CategoryAttribute("Behavior"), DefaultValueAttribute(0), _
    LocalizableAttribute(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' Any drop mode other than vbOLEDropNone turns on AllowDrop. Without it, OnDragEnter,
            ' OnDragOver and OnDragDrop would never run.
            Me.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent() As Object Implements VBLibrary.IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Placement() As MSComctlLib.PlacementConstants
        Get
            ' All four TabAlignment values are covered, so each alignment maps back to its
            ' matching placement.
            Select Case Alignment
                Case TabAlignment.Top
                    Return MSComctlLib.PlacementConstants.tabPlacementTop
                Case TabAlignment.Bottom
                    Return MSComctlLib.PlacementConstants.tabPlacementBottom
                Case TabAlignment.Left
                    Return MSComctlLib.PlacementConstants.tabPlacementLeft
                Case TabAlignment.Right
                    Return MSComctlLib.PlacementConstants.tabPlacementRight
            End Select
        End Get
        Set(ByVal value As MSComctlLib.PlacementConstants)
            Select Case value
                Case MSComctlLib.PlacementConstants.tabPlacementTop
                    Alignment = TabAlignment.Top
                Case MSComctlLib.PlacementConstants.tabPlacementBottom
                    Alignment = TabAlignment.Bottom
                Case MSComctlLib.PlacementConstants.tabPlacementLeft
                    Alignment = TabAlignment.Left
                Case MSComctlLib.PlacementConstants.tabPlacementRight
                    Alignment = TabAlignment.Right
                Case Else
                    ' An unknown placement is reported through VB6Errors.InvalidPropertyValue, and
                    ' Alignment is not assigned.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Always vbTwips; assignments are ignored. Every conversion through ScaleX, ScaleY and the To
    ''' and From pixel methods therefore treats container units as twips.
    ''' </summary>
    Private Property IVB6ControlContainer_ScaleMode() As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return VBRUN.ScaleModeConstants.vbTwips
        End Get
        Set(ByVal value As VBRUN.ScaleModeConstants)
            'do nothing
        End Set
    End Property

    <Browsable(False), _
        DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedItem() As VB6Tab
        Get
            ' Returns Nothing when no page is selected. Otherwise the selected TabPage is mapped
            ' back to its VB6Tab through FindVB6Item.
            If SelectedTab Is Nothing Then Return Nothing
            Return Tabs.FindVB6Item(SelectedTab)
        End Get
        Set(ByVal Value As VB6Tab)
            If Value Is Nothing Then
                ' Assigning Nothing clears the selection.
                SelectedTab = Nothing
            ElseIf SelectedTab IsNot Value.Object Then
                ' Changing to a different page leaves BeforeClick and Click to OnDeselecting and
                ' OnSelectedIndexChanged.
                SelectedTab = Value.Object
            Else
                ' Re-selecting the tab that is already selected changes nothing in the base
                ' control, so no events would follow. BeforeClick and Click are raised here
                ' directly, without checking IgnoreClickEvents or design mode. For example, with
                ' tab 2 selected, assigning tab 2 raises BeforeClick with 0, and Click follows if
                ' the handler leaves it at 0.
                Dim nofireclick As Short = 0
                VB6ByrefShortEventDispatcher.Raise(Me, "BeforeClick", nofireclick)
                If nofireclick = 0 Then
                    VB6EventDispatcher.Raise(Me, "Click")
                End If
            End If
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), _
    ObsoleteAttribute("A propriedade Separators não é suportada e sempre retorna True. Atribuir False dispara uma exceção."), _
    VB6Annotation(WarningID:=VB6WarningID.TabStrip_Separators)> _
    Public Property Separators() As Boolean
        Get
            ' Always True. Setting True is accepted, and only False is reported.
            Return True
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                VB6Errors.UnsupportedMember(Me, "A propriedade Separators não é suportada e sempre retorna True. Atribuir False dispara uma exceção.")
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property ShowTips() As Boolean
        Get
            Return ShowToolTips()
        End Get
        Set(ByVal Value As Boolean)
            ShowToolTips() = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Style() As MSComctlLib.TabStyleConstants
        Get
            ' Normal, and any Appearance value not matched above, reads back as tabTabs.
            Select Case Appearance
                Case TabAppearance.Buttons
                    Return MSComctlLib.TabStyleConstants.tabButtons
                Case TabAppearance.FlatButtons
                    Return MSComctlLib.TabStyleConstants.tabFlatButtons
                Case Else
                    Return MSComctlLib.TabStyleConstants.tabTabs
            End Select
        End Get
        Set(ByVal value As MSComctlLib.TabStyleConstants)
            Select Case value
                Case MSComctlLib.TabStyleConstants.tabTabs
                    Appearance = TabAppearance.Normal
                Case MSComctlLib.TabStyleConstants.tabButtons
                    Appearance = TabAppearance.Buttons
                Case MSComctlLib.TabStyleConstants.tabFlatButtons
                    Appearance = TabAppearance.FlatButtons
                Case Else
                    ' An unknown style is reported and Appearance is left unchanged.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Holds the last assigned value in twips. It is what the getter returns during initialization,
    ''' and EndInit replays it through the setter.
    ''' </summary>
    Private _tabFixedHeight As Short
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property TabFixedHeight() As Short
        Get
            ' After initialization the value is read back from ItemSize. A twips value that does
            ' not fall on a whole pixel can therefore return slightly changed, and a value of 0
            ' that was set returns the current height, not 0.
            If ObjectIsInitializing Then Return _tabFixedHeight
            ' in twips 
            Return CShort(VB6Utils.FromPixelY(Me, Me.ItemSize.Height, True, False))
        End Get
        Set(ByVal value As Short)
            _tabFixedHeight = value
            ' A value of 0 is stored but leaves ItemSize as it is, so the default header height
            ' stays in effect.
            If ObjectIsInitializing OrElse value = 0 Then Return
            ' need to be xlated with the display resolution 
            Dim newHeight As Integer = VB6Utils.ToPixelY(Me, value, True, False)
            ' Only the height changes; the current header width is kept.
            Me.ItemSize = New Size(ItemSize.Width, newHeight)
        End Set
    End Property

    Private _tabFixedWidth As Short
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property TabFixedWidth() As Short
        Get
            ' Same read-back rules as TabFixedHeight: stored twips during initialization, and
            ' ItemSize converted back to twips afterwards.
            If ObjectIsInitializing Then Return _tabFixedWidth
            'in twips 
            Return CShort(VB6Utils.FromPixelX(Me, Me.ItemSize.Width, True))
        End Get
        Set(ByVal value As Short)
            _tabFixedWidth = value
            If ObjectIsInitializing OrElse value = 0 Then Return
            'need to be xlated with the display resolution 
            Dim newWidth As Integer = VB6Utils.ToPixelX(Me, value, True)
            ' Only the width changes; the current header height is kept.
            Me.ItemSize = New Size(newWidth, Me.ItemSize.Height)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), _
        ObsoleteAttribute("A propriedade TabMinWidth não é suportada e sempre retorna 0. Atribuir um valor diferente de zero dispara uma exceção."), _
        VB6Annotation(WarningID:=VB6WarningID.TabStrip_TabMinWidth)> _
    Public Property TabMinWidth() As Single
        Get
            ' Always 0. Setting 0 is accepted, and any other value is reported.
            Return 0
        End Get
        Set(ByVal value As Single)
            If value <> 0 Then
                VB6Errors.UnsupportedMember(Me, "A propriedade TabMinWidth não é suportada e sempre retorna 0. Atribuir um valor diferente de zero dispara uma exceção.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Created with this strip as its owner and never replaced. CopyFrom and EndInit add into this
    ''' same collection.
    ''' </summary>
    Private ReadOnly _tabs As New VB6Tabs(Me)
    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Tabs() As VB6Tabs
        Get
            Return _tabs
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), _
        ObsoleteAttribute("A propriedade TabStyle não é suportada e sempre retorna 0-Standard. Atribuir um valor diferente de zero dispara uma exceção."), _
        VB6Annotation(WarningID:=VB6WarningID.TabStrip_TabStyle)> _
    Public Property TabStyle() As MSComctlLib.TabSelStyleConstants
        Get
            ' Always tabTabStandard. Setting any other value is reported.
            Return MSComctlLib.TabSelStyleConstants.tabTabStandard
        End Get
        Set(ByVal value As MSComctlLib.TabSelStyleConstants)
            If value <> MSComctlLib.TabSelStyleConstants.tabTabStandard Then
                VB6Errors.UnsupportedMember(Me, "A propriedade TabStyle não é suportada e sempre retorna 0-Standard. Atribuir um valor diferente de zero dispara uma exceção.")
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property TabWidthStyle() As MSComctlLib.TabWidthStyleConstants
        Get
            ' All three SizeMode values map to a width style: Normal to nonjustified, FillToRight
            ' to justified, and Fixed to fixed.
            Select Case SizeMode
                Case TabSizeMode.Normal
                    Return MSComctlLib.TabWidthStyleConstants.tabNonJustified
                Case TabSizeMode.FillToRight
                    Return MSComctlLib.TabWidthStyleConstants.tabJustified
                Case TabSizeMode.Fixed
                    Return MSComctlLib.TabWidthStyleConstants.tabFixed
            End Select
        End Get
        Set(ByVal value As MSComctlLib.TabWidthStyleConstants)
            Select Case value
                Case MSComctlLib.TabWidthStyleConstants.tabJustified
                    SizeMode = TabSizeMode.FillToRight
                Case MSComctlLib.TabWidthStyleConstants.tabNonJustified
                    SizeMode = TabSizeMode.Normal
                Case MSComctlLib.TabWidthStyleConstants.tabFixed
                    SizeMode = TabSizeMode.Fixed
                Case Else
                    ' An unknown width style is reported and SizeMode is left unchanged.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            ' The tooltip text is read and written through VB6Utils, not stored in this class.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property Top() As Single Implements VBLibrary.IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Cache of the transparent children, passed to VB6Utils.GetTransparentControls with Controls
    ''' on every read. ControlAdded_Handler clears it to Nothing so the list is built again.
    ''' </summary>
    Private _transparentControls As List(Of IVB6TransparentControl)
    <EditorBrowsableAttribute(EditorBrowsableState.Never), _
    Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Protected Friend Property TransparentControls() As List(Of IVB6TransparentControl) Implements IVB6ControlContainer.TransparentControls
        Get
            Return VB6Utils.GetTransparentControls(_transparentControls, Me.Controls)
        End Get
        Set(ByVal value As List(Of IVB6TransparentControl))
            _transparentControls = value
        End Set
    End Property

    <CategoryAttribute("Help"), DefaultValueAttribute(0), _
    LocalizableAttribute(True)> _
    Public Property WhatsThisHelpID() As Integer Implements VBLibrary.IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            ' Used with HelpContextID by OnHelpRequested and ShowWhatsThis.
            _WhatsThisHelpID = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Property Width() As Single Implements VBLibrary.IVB6Control.Width
        Get
            ' Width is in container units, converted by VB6Utils like Left, Top and Height.
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

End Class
