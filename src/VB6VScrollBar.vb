' A Windows Forms vertical scroll bar that behaves like the classic VB6 scroll bar, with
' Short-typed Min, Max, Value, SmallChange and LargeChange properties and a Max that may be lower
' than Min. Range changes go through SetMinMax, which stores the base range in ascending order and
' records the reversal in _minMaxInverted; the Value, Min and Max getters and setters use that
' flag to map values back and forth. When the user scrolls, OnScroll sets the base value while
' _isScrolling is True so OnValueChanged stays silent, raises Scroll, and sets
' _pendingChangeEvent. FirePendingChange then raises a single Change when a key is released or
' when the mouse moves with the left button up. Values assigned in code raise Change at once, and
' layout, help, drag, tooltip and container work is handed to VB6Utils.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing

<DefaultEvent("Change"), _
 ToolboxBitmap(GetType(System.Windows.Forms.VScrollBar)), _
 ToolboxItem(True), _
 VB6Object("VB.VScrollBar", DefaultMember:="Value", DefaultPropertyValues:="LargeChange=1,Max=32767,TabStop=True,SmallChange=1")> _
Public Class VB6VScrollBar
    Inherits System.Windows.Forms.VScrollBar
    Implements IVB6Control
    Implements IClassicDragDrop

#Region "Events"

    ' declare the events specific to VB6 compatibility
    Shadows Event Change As VBLibrary.Events.VB6EventHandler
    ''' <summary>
    ''' The handlers in this class never call RaiseEvent for these events: Change, Scroll, GotFocus
    ''' and LostFocus are raised by name through VB6EventDispatcher.Raise, and key and validate
    ''' events go through VB6Utils helpers.
    ''' </summary>
    Shadows Event DragDrop As VBLibrary.Events.VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Shadows Event DragOver As VBLibrary.Events.VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Shadows Event GotFocus As VBLibrary.Events.VB6EventHandler
    Shadows Event KeyDown As VBLibrary.Events.VB6KeyEventHandler
    Shadows Event KeyPress As VBLibrary.Events.VB6KeyPressEventHandler
    Shadows Event KeyUp As VBLibrary.Events.VB6KeyEventHandler
    Shadows Event LostFocus As VBLibrary.Events.VB6EventHandler
    Shadows Event Scroll As VBLibrary.Events.VB6EventHandler
    Shadows Event Validate As VBLibrary.Events.VB6CancelEventHandler

    Public Sub New()
        ' A WinForms scroll bar lets the user reach only Maximum - LargeChange + 1, so a base
        ' LargeChange of 1 keeps Max reachable. For example, with Max 100 and a base LargeChange
        ' of 10, the thumb would stop at 91.
        MyBase.LargeChange = 1
    End Sub

    ''' <summary>
    ''' Runs after a key is released, so holding an arrow key raises a Scroll for each step and then
    ''' one Change on release.
    ''' </summary>
    Private Sub Control_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        FirePendingChange()
    End Sub

    ''' <summary>
    ''' Attached and detached only through SetDragMode in the DragMode setter, which receives this
    ''' method's address.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Despite its name, this handler runs on MouseMove. It reads the shared MouseButtons state, so
    ''' a queued Change fires on the first move after the left button has been released.
    ''' </summary>
    Private Sub Control_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' This code is similar to Control_KeyUp.
        If (MouseButtons And Windows.Forms.MouseButtons.Left) = 0 Then
            ' The left mouse button is released.
            FirePendingChange()
        End If
    End Sub

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        ' The action defaults to vbBeginDrag when the caller omits it.
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Private Sub FirePendingChange()
        ' The flag is cleared before raising the event, so a handler that causes another key-up or
        ' mouse move cannot raise Change twice for the same scroll.
        If _pendingChangeEvent Then
            _pendingChangeEvent = False
            VBLibrary.Events.VB6EventDispatcher.Raise(Me, "Change")
        End If
    End Sub

    ''' <summary>
    '''Moves the control to a new location.
    ''' </summary>
    Public Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
                              Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        ' Omitted arguments arrive as Single.MinValue.
        VB6Utils.Move(Me, left, top, width, height)
    End Sub


    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        ' The base handler runs first, and then the VB6 GotFocus is raised.
        VBLibrary.Events.VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base handler runs only when ShowHelp returns False. Both help IDs are passed so
        ' VB6Utils can pick the topic.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            ' don't call the base class if the help should open
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VBLibrary.Events.VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub


    ''' <summary>
    ''' This flag is True only inside the Try block of OnScroll, and OnValueChanged checks it to
    ''' keep user scrolling from raising an immediate Change.
    ''' </summary>
    Private _isScrolling As Boolean ' This value is True if the control is currently scrolling.

    ''' <summary>
    ''' This is the only path that sets _pendingChangeEvent.
    ''' </summary>
    Protected Overrides Sub OnScroll(ByVal e As System.Windows.Forms.ScrollEventArgs)
        ' When IgnoreLargeChange is on, the base LargeChange is 1, so StepScroll receives the
        ' stored _smallChange and _largeChange along with e before the base handler and
        ' subscribers see it.
        If _ignoreLargeChange Then VB6Utils.StepScroll(Me, e, _smallChange, _largeChange)
        MyBase.OnScroll(e)
        ' Nothing is raised when the scroll leaves the value unchanged, for example when the up
        ' arrow is clicked while already at the top.
        If e.OldValue <> e.NewValue Then
            Try
                _isScrolling = True
                ' This assignment makes OnValueChanged run while _isScrolling is True, so it
                ' raises no Change here.
                MyBase.Value = e.NewValue
                VBLibrary.Events.VB6EventDispatcher.Raise(Me, "Scroll")
            Finally
                _isScrolling = False
                ' Because this runs in Finally, Change is still queued even if a Scroll handler
                ' throws.
                _pendingChangeEvent = True
            End Try
        End If
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Protected Overrides Sub OnValueChanged(ByVal e As System.EventArgs)
        MyBase.OnValueChanged(e)
        ' Change fires directly for values assigned in code. It is suppressed during OnScroll and
        ' while SetMinMax sets the range.
        If Not _isScrolling AndAlso Not _ignoreChangeEvent Then VBLibrary.Events.VB6EventDispatcher.Raise(Me, "Change")
    End Sub

    ' Even if the mouse button is released while outside the scroll bar, the Change event must be
    ' fired.
    Private _pendingChangeEvent As Boolean ' This value is True if the value changed while scrolling.


#End Region

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6VScrollBar
        ' Lets a VB6Variant be assigned to this type, with the conversion done by
        ' VB6Variant.ConvertToType.
        Return VB6Variant.ConvertToType(Of VB6VScrollBar)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6VScrollBar) As VB6Variant
        ' The reverse conversion wraps the control through VB6Variant.ConvertFromType.
        Return VB6Variant.ConvertFromType(Of VB6VScrollBar)(obj)
    End Operator

    ' implement the IVB6Control interface (except Container)
    Private _DragIcon As Bitmap
    Private _HelpContextID As Integer
    Private _WhatsThisHelpID As Integer

    ' the OnChange implementation
    Private _ignoreChangeEvent As Boolean

    Public Sub SetFocus()
        Focus()
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <DefaultValue(GetType(Icon), Nothing), _
        VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(ByVal value As Bitmap)
            _DragIcon = value
        End Set
    End Property

    Private _dragMode As VBRUN.DragModeConstants

    <DefaultValue(VBRUN.DragModeConstants.vbManual)> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' The setter never assigns _dragMode itself. The field and the mouse-move handler are
            ' handed to SetDragMode, which is where the mode is applied.
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Height() As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <DefaultValue(0), _
        Category("Help"), _
        Localizable(True)> _
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal value As Integer)
            _HelpContextID = value
        End Set
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' Defaults to True, matching the base LargeChange of 1 set in the constructor.
    ''' </summary>
    Private _ignoreLargeChange As Boolean = True

    <DefaultValue(True), _
        Category("Behavior")> _
    Public Property IgnoreLargeChange() As Boolean
        Get
            Return _ignoreLargeChange
        End Get
        Set(ByVal value As Boolean)
            ' Acts only on a real change. Turning it on forces the base LargeChange to 1, and
            ' turning it off restores the stored value. For example, with LargeChange 10, setting
            ' this to True leaves the base at 1 while _largeChange stays 10.
            If _ignoreLargeChange <> value Then
                _ignoreLargeChange = value
                MyBase.LargeChange = If(value, 1, _largeChange)
            End If
        End Set
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    Private _largeChange As Short = 1

    <DefaultValue(CType(1, Short)), _
        Category("Behavior")> _
    Public Property LargeChange() As Short
        Get
            Return _largeChange
        End Get
        Set(ByVal value As Short)
            ' The VB6 value is always stored, but it is forwarded to the base only when it is not
            ' being ignored, so it survives toggling IgnoreLargeChange.
            _largeChange = value
            If Not IgnoreLargeChange Then MyBase.LargeChange = value
        End Set
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Max() As Short
        Get
            ' Maps the stored range back to the VB6 view. For example, after Min=10 and Max=0, the
            ' base holds Minimum 0 and Maximum 10 with the inversion flag set, and this getter
            ' returns 0.
            Return CShort(If(Not _minMaxInverted, Maximum, Minimum))
        End Get
        Set(ByVal value As Short)
            ' Passes the current Min so SetMinMax can recompute the inversion from both ends.
            SetMinMax(Min, value)
        End Set
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Min() As Short
        Get
            Return CShort(If(Not _minMaxInverted, Minimum, Maximum))
        End Get
        Set(ByVal value As Short)
            SetMinMax(value, Max)
        End Set
    End Property

    ' this is true if the max index is less than the min index
    Private _minMaxInverted As Boolean


    Private _mouseIcon As Icon

    <Browsable(False), _
        DefaultValue(GetType(Icon), Nothing), _
        VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property MouseIcon() As Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As Icon)
            ' The cursor is applied before the field is updated, combining the new icon with the
            ' stored pointer. The MousePointer setter mirrors this from the other side.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    Private _mousePointer As VBRUN.MousePointerConstants

    <Browsable(False), _
        DefaultValue(VBRUN.MousePointerConstants.vbDefault)> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    ' we cannot override VSB.Name as String in VB2008
    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property


    <Browsable(False), _
            DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As System.Windows.Forms.VScrollBar
        Get
            ' Returns this instance typed as the plain WinForms control.
            Return Me
        End Get
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a value that determines whether the control is displayed from right to left.
    ''' </summary>
    <Browsable(True), _
     Category("Appearance"), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
     Localizable(True), _
     DefaultValue(False)> _
     Public Shadows Property RightToLeft() As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetRightToLeft(Me, Value)
        End Set
    End Property

    Private _smallChange As Short = 1

    <DefaultValue(CType(1, Short)), _
        Category("Behavior")> _
        Public Property SmallChange() As Short
        Get
            Return _smallChange
        End Get
        Set(ByVal value As Short)
            _smallChange = value
            ' Unlike LargeChange, SmallChange is always forwarded to the base.
            MyBase.SmallChange = value
        End Set
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    <DefaultValue(CType(0, Short)), _
        Category("Behavior"), _
        Localizable(True)> _
    Public Shadows Property Value() As Short
        Get
            ' For an inverted range the value is mirrored. For example, with base Minimum 0,
            ' Maximum 10 and a base value of 3, Value returns 0+10-3 = 7.
            Return CShort(If(Not _minMaxInverted, MyBase.Value, Minimum + Maximum - MyBase.Value))
        End Get
        Set(ByVal value As Short)
            ' This applies the same mirror in reverse, so assigning 7 stores 3. The base control
            ' throws ArgumentOutOfRangeException for values outside Minimum..Maximum.
            If _minMaxInverted Then value = CShort(Minimum + Maximum - value)
            MyBase.Value = value
        End Set
    End Property

    <DefaultValue(0), _
        Category("Help"), _
        Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property

    <Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

    ' this method is called to update min/max after assigning either of them
    Private Sub SetMinMax(ByVal min As Short, ByVal max As Short)
        ' Read before the inversion flag changes, so this value is in the old VB6 orientation.
        Dim oldValue As Short = Value

        ' see whether the scrollbar is reversed
        _minMaxInverted = max < min
        ' Swapping keeps the base Minimum no greater than Maximum, since the WinForms control
        ' cannot hold a reversed range.
        If _minMaxInverted Then
            Dim tempValue As Short = min
            min = max
            max = tempValue
        End If

        ' to avoid receiving change events while settings min and max, prevent the change event
        _ignoreChangeEvent = True
        ' With the flag set, value changes the base makes while the range is being replaced do not
        ' raise Change.
        MyBase.Minimum = min
        MyBase.Maximum = max

        ' An old value outside the new range is clamped with Change enabled, so Change fires. A
        ' value still inside the range is restored while Change is suppressed. For example, with
        ' Min 0, an old Value of 50 and a new Max of 20, Value becomes 20 and Change is raised.
        If oldValue < min Then
            ' adjust the value if it's smaller
            _ignoreChangeEvent = False
            Value = min
        ElseIf oldValue > max Then
            ' adjust the value if it's bigger
            _ignoreChangeEvent = False
            Value = max
        Else
            ' restore the original one
            Value = oldValue
            _ignoreChangeEvent = False
        End If
    End Sub

End Class
