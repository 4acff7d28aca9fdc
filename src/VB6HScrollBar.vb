' Wraps the Windows Forms horizontal scroll bar so it behaves like the classic VB scroll bar. It
' exposes Short-typed Min, Max, Value, SmallChange and LargeChange, raises events by name through
' VB6EventDispatcher, and hands layout, help and drag members to VB6Utils. A Min above Max is
' supported by storing the swapped bounds in the base control and mirroring Value through Minimum
' + Maximum - value, with _minMaxInverted as the shared flag. While the user scrolls, OnScroll
' raises Scroll at once but only marks Change as pending; FirePendingChange raises it later, after
' a key is released or the mouse moves with the left button up. A Value change made from code
' raises Change immediately unless SetMinMax is suppressing it.
Imports System.ComponentModel
Imports VBLibrary.VBRUN

<ToolboxBitmap(GetType(HScrollBar))>
<ToolboxItem(True)>
<DefaultEvent("Change")>
<VB6Object("VB.HScrollBar", DefaultMember:="Value", DefaultPropertyValues:="LargeChange=1,Max=32767,TabStop=True,SmallChange=1")>
Public Class VB6HScrollBar
    Inherits HScrollBar
    Implements IVB6Control, IClassicDragDrop


#Region "Events"

    ' Component events
    Public Event Change As Events.VB6EventHandler
    Public Event DragDrop As Events.VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Event DragOver As Events.VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Event GotFocus As Events.VB6EventHandler
    Public Event KeyDown As Events.VB6KeyEventHandler
    Public Event KeyPress As Events.VB6KeyPressEventHandler
    Public Event KeyUp As Events.VB6KeyEventHandler
    Public Event LostFocus As Events.VB6EventHandler
    Public Event Scroll As Events.VB6EventHandler

    ' Control events
    Public Event Validate As Events.VB6CancelEventHandler

#End Region

#Region "Field definitions"

    Private _DragIcon As Bitmap
    Private _dragMode As DragModeConstants
    Private _ignoreChangeEvent As Boolean
    ''' <summary>
    ''' Starts True, so the base LargeChange stays at 1 and OnScroll passes the stored step sizes to
    ''' VB6Utils.StepScroll instead. A Windows Forms scroll bar only lets the user reach Maximum -
    ''' LargeChange + 1, so a base LargeChange of 1 lets the thumb reach Maximum.
    ''' </summary>
    Private _ignoreLargeChange As Boolean = True
    Private _isScrolling As Boolean
    ''' <summary>
    ''' Holds the VB LargeChange even while the base control's LargeChange is pinned to 1.
    ''' </summary>
    Private _largeChange As Short = 1S
    ''' <summary>
    ''' True when the VB Min is greater than the VB Max. The base Minimum and Maximum then hold the
    ''' swapped pair, and Value, Min and Max translate on every read and write.
    ''' </summary>
    Private _minMaxInverted As Boolean
    Private _mouseIcon As Icon
    Private _mousePointer As MousePointerConstants
    ''' <summary>
    ''' Set by OnScroll after each real move and cleared by FirePendingChange, so a drag of many
    ''' steps raises Change only once.
    ''' </summary>
    Private _pendingChangeEvent As Boolean
    Private _smallChange As Short = 1S

#End Region

    ''' <summary>
    ''' Matches the defaults of the fields: ignore mode is on, so the base step starts at 1 like
    ''' _largeChange.
    ''' </summary>
    Public Sub New()
        ' Initialize the base control's LargeChange property to default value
        MyBase.LargeChange = 1
    End Sub


#Region "Event handlers"

    ''' <summary>
    ''' Handles the base KeyUp event, which is raised inside OnKeyUp below. A keyboard scroll
    ''' therefore raises its Change after the key is released rather than on every repeat.
    ''' </summary>
    Private Sub Control_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Make sure we fire a pending change event
        FirePendingChange()
    End Sub

    ''' <summary>
    ''' Not wired with Handles: the DragMode setter passes it to VB6Utils.SetDragMode as the
    ''' mouse-move handler used for automatic dragging.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Call VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Despite its name, this handles MouseMove. It reads the shared Control.MouseButtons state, so
    ''' the pending Change fires on the first mouse move over the control once the left button is no
    ''' longer held.
    ''' </summary>
    Private Sub Control_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Make sure we fire a pending change event
        If (MouseButtons And MouseButtons.Left) = 0 Then FirePendingChange()
    End Sub

#End Region

#Region "Methods"

    Public Sub Drag(Optional ByVal action As DragConstants = DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        Call VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Clears the flag before raising the event, so a Change handler that triggers this method
    ''' again cannot raise Change twice.
    ''' </summary>
    Private Sub FirePendingChange()
        If _pendingChangeEvent Then
            _pendingChangeEvent = False
            VBLibrary.Events.VB6EventDispatcher.Raise(Me, NameOf(Change))
        End If
    End Sub

    Public Sub Move(ByVal left As Single,
                    Optional ByVal top As Single = Single.MinValue,
                    Optional ByVal width As Single = Single.MinValue,
                    Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Protected Overrides Sub OnGotFocus(e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VBLibrary.Events.VB6EventDispatcher.Raise(Me, NameOf(GotFocus))
    End Sub

    Protected Overrides Sub OnHelpRequested(e As System.Windows.Forms.HelpEventArgs)
        ' Try to display WhatsThis Help first, then the specified HelpFile
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            ' Not handled so propagate to the parent
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ''' <summary>
    ''' The base call raises the .NET KeyDown first, then the VB handlers receive the same
    ''' arguments.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyDown), e)
    End Sub

    Protected Overrides Sub OnKeyPress(e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, NameOf(KeyUp), e)
    End Sub

    Protected Overrides Sub OnLostFocus(e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VBLibrary.Events.VB6EventDispatcher.Raise(Me, NameOf(LostFocus))
    End Sub

    ''' <summary>
    ''' In ignore mode StepScroll works from the stored small and large steps, because the base
    ''' LargeChange is pinned to 1. The .NET Scroll event is raised next. When the value does not
    ''' move, for example when pressing the arrow at an end, neither Scroll nor a pending Change is
    ''' produced.
    ''' </summary>
    Protected Overrides Sub OnScroll(e As System.Windows.Forms.ScrollEventArgs)
        If _ignoreLargeChange Then VB6Utils.StepScroll(Me, e, _smallChange, _largeChange)
        MyBase.OnScroll(e)
        If e.OldValue <> e.NewValue Then
            Try
                ' This speeds up updating the Value and also ignores the ValueChanged event
                _isScrolling = True
                ' Writing the base value triggers OnValueChanged, which sees _isScrolling and
                ' stays silent. e.NewValue is in base coordinates, so with inverted bounds the VB
                ' Value reported to handlers is already mirrored.
                MyBase.Value = e.NewValue

                VBLibrary.Events.VB6EventDispatcher.Raise(Me, NameOf(Scroll))
            Finally
                ' This runs in Finally, so a Scroll handler that throws still leaves the flag
                ' reset and the Change pending.
                _isScrolling = False
                ' Remember to fire the pending Change event
                _pendingChangeEvent = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The VB Validate handler receives the same CancelEventArgs after the .NET Validating
    ''' handlers, so a cancel from either side lands in one object.
    ''' </summary>
    Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)

        ' Ask Toolkit to dispatch to original Validate event handler
        Call VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' Raises Change only for changes that did not come from user scrolling; those are deferred
    ''' through _pendingChangeEvent instead.
    ''' </summary>
    Protected Overrides Sub OnValueChanged(e As System.EventArgs)
        MyBase.OnValueChanged(e)
        If Not _isScrolling Then
            If Not _ignoreChangeEvent Then
                VBLibrary.Events.VB6EventDispatcher.Raise(Me, NameOf(Change))
            End If
        End If
    End Sub

    Public Shared Widening Operator CType(ByVal obj As VB6HScrollBar) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6HScrollBar
        Return VB6Variant.ConvertToType(Of VB6HScrollBar)(var)
    End Operator

    Public Sub SetFocus()
        Me.Focus()
    End Sub

    ' Used to set inverted Min and Max
    Private Sub SetMinMax(ByVal min As Short, ByVal max As Short)
        ' Read through the VB Value getter while the old inversion flag still applies, so the
        ' saved value is in VB terms.
        Dim val As Short = Value

        ' First reset base control's Min and Max
        _minMaxInverted = max < min
        ' For example, Min=0 and Max=100 followed by Max=-10 calls SetMinMax(0, -10). The bounds
        ' are inverted, so the base gets Minimum -10 and Maximum 0. A saved Value of 50 is above
        ' 0, so it is clamped to 0; since VB Min is 0 here, that is the Min end.
        If _minMaxInverted Then
            Dim tmp As Short = min : min = max : max = tmp
        End If
        ' Silences any ValueChanged the base raises while its bounds are rewritten.
        _ignoreChangeEvent = True
        MyBase.Minimum = min : MyBase.Maximum = max

        ' Then reset current Value
        If val < min Then
            ' Cleared before the assignment, so a clamped value does raise Change.
            _ignoreChangeEvent = False
            Value = min
        ElseIf val > max Then
            _ignoreChangeEvent = False
            Value = max
        Else
            ' Keep same Value
            Value = val
            ' Cleared only after restoring the value, so keeping the same VB value stays silent
            ' even when a change in inversion moves the base value.
            _ignoreChangeEvent = False
        End If
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region

#Region "Properties"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(value As Bitmap)
            _DragIcon = value
        End Set
    End Property

    <DefaultValue(DragModeConstants.vbManual)>
    Public Property DragMode As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(value As DragModeConstants)
            Call VB6Utils.SetDragMode(Me, value, _dragMode, New MouseEventHandler(AddressOf Control_MouseMoveDD))
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Height As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Category("Help"), Localizable(True), DefaultValue(0)>
    Public Property HelpContextID As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(value As Integer)
            _HelpContextID = value
        End Set
    End Property
    Dim _HelpContextID As Integer

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <DefaultValue(True)>
    Public Property IgnoreLargeChange As Boolean
        Get
            Return _ignoreLargeChange
        End Get
        Set(ByVal value As Boolean)
            ' When ignore mode is switched on, the base step is reset to 1; when it is switched
            ' off, the stored LargeChange is pushed to the base.
            If _ignoreLargeChange <> value Then
                _ignoreLargeChange = value
                MyBase.LargeChange = If(value, 1, _largeChange)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Category("Behavior"), DefaultValue(1S)>
    Public Shadows Property LargeChange As Short
        Get
            Return _largeChange
        End Get
        Set(ByVal value As Short)
            ' Always stored, so switching IgnoreLargeChange off later can still apply it.
            _largeChange = value
            ' The base property is only updated when not in "ignore" mode
            If Not IgnoreLargeChange Then
                MyBase.LargeChange = value
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Max As Short
        Get
            ' With inverted bounds the VB Max is the larger VB value's partner, which the base
            ' holds as Minimum.
            Return If(_minMaxInverted, Me.Minimum, Me.Maximum)
        End Get
        Set(ByVal value As Short)
            ' Paired with the current Min, so setting Max below Min inverts the range instead of
            ' clamping it.
            SetMinMax(Min, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Min As Short
        Get
            Return If(_minMaxInverted, Me.Maximum, Me.Minimum)
        End Get
        Set(ByVal value As Short)
            SetMinMax(value, Max)
        End Set
    End Property

    <Browsable(False)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)> _
    <DefaultValue(GetType(Icon), Nothing)> _
    Public Shadows Property MouseIcon As Icon
        Get
            Return _mouseIcon
        End Get
        Set(value As Icon)
            ' The cursor is recomputed from the new icon together with the stored pointer before
            ' the field is updated.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(MousePointerConstants.vbDefault)> _
    Public Shadows Property MousePointer As MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(value As MousePointerConstants)
            ' Recomputes the cursor from the new pointer and the stored icon.
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject As System.Windows.Forms.HScrollBar
        Get
            ' The control is itself the .NET scroll bar, so it returns itself.
            Return Me
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(True), Category("Appearance"), Localizable(True)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(False)>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    <Category("Behavior"), DefaultValue(1S)>
    Public Shadows Property SmallChange As Short
        Get
            Return _smallChange
        End Get
        Set(ByVal value As Short)
            _smallChange = value
            ' Unlike LargeChange, this is always copied to the base control.
            MyBase.SmallChange = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    <Category("Behavior"), Localizable(True), DefaultValue(0S)>
    Public Shadows Property Value As Short
        Get
            ' For example, with base bounds -10 and 0 and a base value of -3, the VB Value is -10
            ' + 0 - (-3) = -7.
            Return If(_minMaxInverted, Me.Minimum + Me.Maximum - MyBase.Value, MyBase.Value)
        End Get
        Set(ByVal value As Short)
            If _minMaxInverted Then
                ' Applies the same mirror as the getter, so writing a value and reading it back
                ' returns the same number.
                value = Me.Minimum + Me.Maximum - value
            End If
            MyBase.Value = value
        End Set
    End Property

    <Category("Help"), Localizable(True), DefaultValue(0)>
    Public Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property
    Dim _WhatsThisHelpID As Integer

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Width As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

#End Region

End Class
