' Wraps a WinForms horizontal and a vertical scroll bar that both fill the control, and shows only
' the one that matches Orientation. Min, Max, Value, SmallChange and LargeChange are written to
' both bars, so switching orientation keeps the state. Reads come from HScrollBar or from the
' visible bar. When Min is set above Max, the bars get the swapped range and _minMaxInverted makes
' every position read or written as Minimum + Maximum - position. The visible bar's Scroll and
' ValueChanged events are turned into the named Scroll and Change events through
' VB6EventDispatcher, and the other VB6-style members delegate to VB6Utils.
Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic

Imports VBLibrary.Events

<DefaultEvent("Change"), _
ToolboxBitmap(GetType(System.Windows.Forms.VScrollBar)), _
VB6Object("MSComCtl2.FlatScrollBar", DefaultMember:="Value", DefaultPropertyValues:="LargeChange=1,Max=32767,Orientation=1", IgnoreMembers:="Appearance|BorderStyle|Negotiate|Orientation|Orig.+") _
> _
Public Partial Class VB6FlatScrollBar
    Inherits UserControl
    Implements IVB6Control
    Implements IClassicDragDrop

    ''' <summary>
    ''' ScrollBar_ValueChanged raises this by name for the visible bar, so it fires both for user
    ''' scrolling and when code changes Value, Min or Max.
    ''' </summary>
    Public Event Change As VB6EventHandler
    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    ''' <summary>
    ''' ScrollBar_Scroll raises this by name only when a user scroll actually moves the value, and
    ''' only after Change has already been raised.
    ''' </summary>
    Public Event Scroll As VB6EventHandler

    Public Sub New()
        InitializeComponent()
        ' Both bars fill the whole client area; the Orientation setter decides which one is
        ' visible, so no other layout code is needed.
        VScrollBar.Dock = DockStyle.Fill
        HScrollBar.Dock = DockStyle.Fill
    End Sub

#Region " Private Fields "

    Private _DragIcon As System.Drawing.Bitmap
    Private _HelpContextID As Integer
    Private _WhatsThisHelpID As Integer

    Private _dragMode As VBRUN.DragModeConstants
    ''' <summary>
    ''' With LargeChange held at 1, a WinForms bar can reach its Maximum by scrolling, because the
    ''' reachable top is Maximum - LargeChange + 1 (Max 100 with LargeChange 10 would stop at 91).
    ''' </summary>
    Private _ignoreLargeChange As Boolean = True
    ''' <summary>
    ''' Kept separately so the requested LargeChange survives while IgnoreLargeChange holds both
    ''' bars at 1.
    ''' </summary>
    Private _largeChange As Short = 1
    Private _mouseIcon As System.Drawing.Icon
    Private _mousePointer As MSComCtl2.MousePointerConstants
    Private _orientation As MSComCtl2.OrientationConstants = MSComCtl2.OrientationConstants.cc2OrientationHorizontal

    ''' <summary>
    ''' Set by SetMinMax when the requested Max is below Min. The bars themselves always hold an
    ''' ascending range, and Value, Min, Max and ScrollBar_Scroll mirror positions through this
    ''' flag.
    ''' </summary>
    Private _minMaxInverted As Boolean

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Handed to VB6Utils.SetDragMode by the DragMode setter as the MouseMove handler.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' MouseMove event is used to check automatic drag. It avoids catching many events
        ' from children controls of containers.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Any orientation other than horizontal selects VScrollBar.
    ''' </summary>
    Private Function GetScrollBar() As ScrollBar
        If Me.Orientation = MSComCtl2.OrientationConstants.cc2OrientationHorizontal Then
            Return HScrollBar
        Else
            Return VScrollBar
        End If
    End Function

    ''' <summary>
    ''' One handler serves both bars; the guard below drops events from the hidden bar.
    ''' </summary>
    Private Sub ScrollBar_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) _
     Handles HScrollBar.Scroll, VScrollBar.Scroll

        ' Ignore events raised for the other ScrollBar
        If sender IsNot GetScrollBar() Then Exit Sub

        ' Set the control's value, raising the change event.
        Dim newValue As Integer = e.NewValue
        ' Mirrors the bar position into control terms: for Min 10, Max 0 the bars span 0..10, so
        ' bar position 3 gives value 0 + 10 - 3 = 7.
        If _minMaxInverted Then newValue = HScrollBar.Minimum + HScrollBar.Maximum - newValue
        ' Assigning Value writes both bars, which raises Change through ScrollBar_ValueChanged;
        ' Scroll is raised only afterwards and only when the position really moved.
        If Me.Value <> newValue Then
            Me.Value = newValue
            VB6EventDispatcher.Raise(Me, "Scroll")
        End If
    End Sub

    ''' <summary>
    ''' The Value setter writes both bars, so both raise ValueChanged; the guard keeps Change from
    ''' being raised twice.
    ''' </summary>
    Private Sub ScrollBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) _
     Handles HScrollBar.ValueChanged, VScrollBar.ValueChanged

        ' Ignore events raised for the other ScrollBar
        If sender IsNot GetScrollBar() Then Exit Sub

        ' Fire the Change event
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

    ''' <summary>
    ''' Callers pass the unchanged bound from the current Min or Max getter, so both arguments are
    ''' in control terms, where either order is allowed.
    ''' </summary>
    Private Sub SetMinMax(ByVal minValue As Short, ByVal maxValue As Short)
        ' Read before the range and the inversion flag change, because the Value getter depends on
        ' both.
        Dim currentValue As Short = Me.Value

        ' Check if min is greater than max
        _minMaxInverted = maxValue < minValue
        ' The swap guarantees that the bars always receive Minimum <= Maximum.
        If _minMaxInverted Then
            Dim tempValue As Short = minValue
            minValue = maxValue
            maxValue = tempValue
        End If

        ' Set the min and max values
        Me.HScrollBar.Minimum = minValue
        Me.VScrollBar.Minimum = minValue
        Me.HScrollBar.Maximum = maxValue
        Me.VScrollBar.Maximum = maxValue

        ' Set the value
        If currentValue < minValue Then
            ' Clamping uses the ascending range, which covers the same set of values as the
            ' requested one. Example: with Min 0, Max 10 and Value 3, setting Min to 20 makes the
            ' bars span 10..20, clamps 3 to 10, and the Value setter stores bar position 10 + 20 -
            ' 10 = 20.
            currentValue = minValue
        ElseIf currentValue > maxValue Then
            currentValue = maxValue
        End If
        ' The Value setter applies the new _minMaxInverted flag, so the stored bar position
        ' matches the new orientation of the range.
        Me.Value = currentValue
    End Sub

    ''' <summary>
    ''' VB6Utils.ShowHelp returns False when it did not handle the request, and only then does
    ''' standard WinForms help run.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' If needed, shows a VB6-like WhatsThisHelp window and cancel standard help
        If VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) = False Then MyBase.OnHelpRequested(e)
    End Sub

#End Region

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        Call VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Single.MinValue is the default for each omitted argument, and all values are passed
    ''' unchanged to VB6Utils.Move.
    ''' </summary>
    Public Shadows Sub Move(ByVal left As Single, _
                   Optional ByVal top As Single = Single.MinValue, _
                   Optional ByVal width As Single = Single.MinValue, _
                   Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        ' Implements control moving in the same way as VB6's Move method
        VB6Utils.Move(Of VB6FlatScrollBar)(Me, left, top, width, height)
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        ' Shows the control's WhatsThisHelp window
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

    ''' <summary>
    ''' Lets the control be assigned where a VB6Variant is expected.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6FlatScrollBar) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6FlatScrollBar)(obj)
    End Operator

    ''' <summary>
    ''' Converts a VB6Variant back to this control type through VB6Variant.ConvertToType.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6FlatScrollBar
        Return VB6Variant.ConvertToType(Of VB6FlatScrollBar)(var)
    End Operator

#Region " Public Properties "

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.FlatScrollBar_Appearance)> _
    <Obsolete("A propriedade Appearance não é suportada e sempre retorna 0-fsb3D. Atribuir um valor diferente dispara uma exceção.")> _
    Public Property Appearance() As MSComCtl2.FlatScrollBarAppearanceConstants
        Get
            ' Always returns fsb3D whatever was assigned, since no field stores it.
            Return MSComCtl2.FlatScrollBarAppearanceConstants.fsb3D
        End Get
        Set(ByVal value As MSComCtl2.FlatScrollBarAppearanceConstants)
            ' Assigning fsb3D is accepted silently; any other value is reported through
            ' VB6Errors.UnsupportedMember.
            If value <> MSComCtl2.FlatScrollBarAppearanceConstants.fsb3D Then
                VB6Errors.UnsupportedMember(Me, "A propriedade Appearance não é suportada e sempre retorna 0-fsb3D. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.FlatScrollBar_Arrows)> _
    <Obsolete("A propriedade Arrows não é suportada e sempre retorna 0-cc2Both. Atribuir um valor diferente dispara uma exceção.")> _
    Public Property Arrows() As MSComCtl2.ArrowsConstants
        Get
            ' Always returns cc2Both, since no field stores it.
            Return MSComCtl2.ArrowsConstants.cc2Both
        End Get
        Set(ByVal value As MSComCtl2.ArrowsConstants)
            ' Only values other than cc2Both reach VB6Errors.UnsupportedMember.
            If value <> MSComCtl2.ArrowsConstants.cc2Both Then
                VB6Errors.UnsupportedMember(Me, "A propriedade Arrows não é suportada e sempre retorna 0-cc2Both. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <VB6Annotation(WarningID:=VB6WarningID.Object)> _
    <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle.")> _
    Public ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself rather than a separate object.
            Return Me
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        ' hWnd is read-only, because modifying it not only has
        ' no meaning in .NET, but might cause provoke BugChecks
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Category("Behavior")> _
    <DefaultValue(True)> _
    Public Property IgnoreLargeChange() As Boolean
        Get
            Return _ignoreLargeChange
        End Get
        Set(ByVal value As Boolean)
            ' Bars are updated only on a real change. True puts 1 on both bars; False restores the
            ' stored _largeChange.
            If _ignoreLargeChange <> value Then
                _ignoreLargeChange = value
                HScrollBar.LargeChange = IIf(value, 1, _largeChange)
                VScrollBar.LargeChange = IIf(value, 1, _largeChange)
            End If
        End Set
    End Property

#End Region

#Region " Implementation of IClassicDragDrop "

    <Category("DragDrop")> _
    <DefaultValue(GetType(System.Drawing.Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Property DragIcon() As System.Drawing.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            ' Only stored here; how it is used during dragging is left to the drag-and-drop
            ' helpers.
            Return _DragIcon
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            _DragIcon = value
        End Set
    End Property

    <Category("DragDrop")> _
    <DefaultValue(VBRUN.DragModeConstants.vbManual)> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' The setter does not assign _dragMode itself; it hands the new mode, the field and
            ' the MouseMove handler to VB6Utils.SetDragMode.
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

#End Region

#Region " Implementation of IVB6Control "

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Height() As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Category("Help")> _
    <DefaultValue(0)> _
    <Localizable(True)> _
    Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal value As Integer)
            _HelpContextID = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(GetType(System.Drawing.Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Property MouseIcon() As System.Drawing.Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            ' The cursor is applied from the current pointer and the new icon before the icon is
            ' stored.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(MSComCtl2.MousePointerConstants.cc2Default)> _
    Public Property MousePointer() As MSComCtl2.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As MSComCtl2.MousePointerConstants)
            ' Mirrors MouseIcon: the cursor is applied with the new pointer and the stored icon,
            ' then the pointer is saved.
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    ' It's a simply forwarding property, but User Controls must implement every property of the interface
    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Category("Appearance")> _
    <DefaultValue(MSComCtl2.OrientationConstants.cc2OrientationHorizontal)> _
    Public Property Orientation() As MSComCtl2.OrientationConstants
        Get
            Return _orientation
        End Get
        Set(ByVal value As MSComCtl2.OrientationConstants)
            ' The field must be stored first, because GetScrollBar reads it to pick the bar to
            ' show.
            _orientation = value
            HScrollBar.Visible = False
            VScrollBar.Visible = False
            ' Hiding both bars and then showing the selected one leaves exactly one bar visible
            ' for any value.
            Me.GetScrollBar.Visible = True
        End Set
    End Property

    <Category("Misc")> _
    <DefaultValue("")> _
    <Localizable(True)> _
    Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            ' The inner bars cover the whole control, so the tooltip is also set on each bar to
            ' appear on hover.
            VB6Utils.SetTooltip(Me, value)
            ToolTip1.SetToolTip(HScrollBar, value)
            ToolTip1.SetToolTip(VScrollBar, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    <Category("Help")> _
    <DefaultValue(0)> _
    <Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

#End Region

#Region " Implementation of other properties of IVB6ScrollBar "

    <Category("Behavior")> _
    <DefaultValue(CShort(1))> _
        Public Property LargeChange() As Short
        Get
            Return _largeChange
        End Get
        Set(ByVal value As Short)
            ' Always stored, but pushed to the bars only while IgnoreLargeChange is False.
            _largeChange = value
            If Not Me.IgnoreLargeChange Then
                HScrollBar.LargeChange = value
                VScrollBar.LargeChange = value
            End If
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(CShort(32767))> _
    Public Property Max() As Short
        Get
            ' While inverted, the requested Max is the bars' Minimum.
            Return IIf(_minMaxInverted = False, HScrollBar.Maximum, HScrollBar.Minimum)
        End Get
        Set(ByVal value As Short)
            ' Passes the current Min as the other bound. Example: with Min 0 and Max 100, setting
            ' Max to -5 calls SetMinMax(0, -5), which inverts the range to bars spanning -5..0.
            SetMinMax(Min, value)
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(CShort(0))> _
    Public Property Min() As Short
        Get
            ' While inverted, the requested Min is the bars' Maximum.
            Return IIf(_minMaxInverted = False, HScrollBar.Minimum, HScrollBar.Maximum)
        End Get
        Set(ByVal value As Short)
            SetMinMax(value, Max)
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(CShort(1))> _
    Public Property SmallChange() As Short
        Get
            ' Read from HScrollBar only; the setter keeps both bars equal.
            Return CShort(HScrollBar.SmallChange)
        End Get
        Set(ByVal value As Short)
            HScrollBar.SmallChange = value
            VScrollBar.SmallChange = value
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(CShort(0))> _
    Public Property Value() As Short
        Get
            Dim scrollBarValue As Integer
            ' Read from the visible bar; with the inverted range -5..0, bar position -5 gives -5 +
            ' 0 - (-5) = 0.
            scrollBarValue = GetScrollBar().Value
            Return IIf(_minMaxInverted = False, CShort(scrollBarValue), _
                                                CShort(HScrollBar.Minimum + HScrollBar.Maximum - scrollBarValue))
        End Get
        Set(ByVal value As Short)
            ' Mirroring is its own inverse, so the same formula maps a control value to a bar
            ' position.
            If _minMaxInverted Then value = CShort(HScrollBar.Minimum + HScrollBar.Maximum - value)
            ' Both bars are written so the hidden one is already in step when Orientation
            ' switches. A value outside Minimum..Maximum is rejected by the WinForms bar.
            HScrollBar.Value = value
            VScrollBar.Value = value
        End Set
    End Property

#End Region

End Class
