' Wraps the WinForms TrackBar as a VB6-style Slider control. It shadows the base events,
' properties and methods with VB6 names and types, and hands sizing, focus, help, drag and
' container work to VB6Utils. Each input override runs the TrackBar handler first and then raises
' the matching VB6 event by name, through VB6EventDispatcher or a VB6Utils dispatch helper. Min
' may be set above Max: SetMinMax stores the pair in ascending order in the base control and
' records the swap in _minMaxInverted. AdjustValue then reflects values across the range, taking
' Orientation into account, so Value, Min and Max report the numbers the caller set.
Imports System.ComponentModel
Imports VBLibrary.Events
Imports VBLibrary.VBRUN
Imports VBLibrary.MSComctlLib

''' <summary>
''' VB6Object ties this class to the MSComctlLib Slider, with Value as the default member and
''' Appearance and Negotiate listed as ignored. The designer shows the TrackBar bitmap and opens
''' Click by default.
''' </summary>
<DefaultEvent("Click"), ToolboxBitmap(GetType(TrackBar)), ToolboxItem(True),
 VB6Object("MSComctlLib.Slider", DefaultMember:="Value", IgnoreMembers:="Appearance|Negotiate")>
Public Class VB6Slider
    Inherits TrackBar
    Implements IVB6Control, IClassicDragDrop

    'Control events
    Public Shadows Event Change As VB6EventHandler
    ''' <summary>
    ''' These events, and Change declared just above, shadow the TrackBar events of the same names
    ''' with VB6 handler types. The overrides and handlers below name each one as a string when they
    ''' raise it.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler
    Public Shadows Event DblClick As VB6EventHandler
    ''' <summary>
    ''' DragDrop and DragOver also satisfy IClassicDragDrop, alongside the DragIcon and DragMode
    ''' members below.
    ''' </summary>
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
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler
    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Shadows Event Scroll As VB6EventHandler
    Public Shadows Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' Backing field for DragMode. It is only handed to VB6Utils.SetDragMode; the property setter
    ''' never assigns it directly.
    ''' </summary>
    Private _dragMode As DragModeConstants
    ''' <summary>
    ''' _mousePointer and _mouseIcon are always passed together to VB6Utils.SetMouseCursor, so
    ''' changing either property reapplies the cursor with the other's stored value.
    ''' </summary>
    Private _mousePointer As MSComctlLib.MousePointerConstants
    Private _mouseIcon As Icon
    ''' <summary>
    ''' Backing field for OLEDropMode, whose setter also keeps AllowDrop in step with it.
    ''' </summary>
    Private _oleDropMode As VBRUN.OLEDropConstants
    ' True if min and max values are inverted for the bar.
    ' VB6 keeps values as set by user (eg. Minimum = 10, Maximum = 0).
    Private _minMaxInverted As Boolean


    'Adjust value depending on the specified orientation
    'especially if min > max
    Private Function AdjustValue(newValue As Integer) As Integer
        ' Converts between the number the caller sees and the number stored in the base TrackBar.
        ' The same routine serves both directions of Value because reflecting twice returns the
        ' starting value.
        Dim adjust As Boolean = _minMaxInverted

        ' Vertical orientation toggles the reflection. A vertical bar is reflected when Min is
        ' below Max and left as is when the range was inverted; a horizontal bar is reflected only
        ' when inverted.
        If Me.Orientation = OrientationConstants.ccOrientationVertical Then
            adjust = Not adjust
        End If

        If adjust Then
            ' Mirrors the value across the stored base range, which is ascending after SetMinMax.
            ' With base Minimum 0 and Maximum 10, a caller Value of 3 is stored as 0 + 10 - 3 = 7,
            ' and reading base 7 gives back 3.
            newValue = CShort(Minimum + Maximum - newValue)
        End If

        'Constrain to the range of values -------------------------------------------
        newValue = Math.Min((Math.Max(newValue, Minimum)), Maximum)

        ' The result has been clamped into the base range just above, so with a base range of 5 to
        ' 10 a reflected 15 is returned as 10.
        AdjustValue = newValue

    End Function

    ''' <summary>
    ''' Every call goes to VB6Errors.UnsupportedMember, whatever the control's state.
    ''' </summary>
    <VB6Annotation(WarningID:=VB6WarningID.Slider_ClearSel), Obsolete("O método ClearSel não é suportado e uma chamada a ele dispara uma exceção.")>
    Public Sub ClearSel()
        VB6Errors.UnsupportedMember("O método ClearSel não é suportado e uma chamada a ele dispara uma exceção.")
    End Sub

    ''' <summary>
    ''' VB6Utils.SetDragMode attaches this as a MouseMove handler from the DragMode setter; it lets
    ''' VB6Utils check each mouse move for an automatic drag.
    ''' </summary>
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' The default action is vbBeginDrag, so Drag() with no argument starts a classic drag through
    ''' VB6Utils.StartDragDrop.
    ''' </summary>
    Sub Drag(Optional action As DragConstants = DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub


    ''' <summary>
    ''' Omitted top, width and height arrive as Single.MinValue and go to VB6Utils.Move unchanged,
    ''' together with left.
    ''' </summary>
    Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As [Single] = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    ''' <summary>
    ''' Starts an OLE drag, passing Nothing as the second argument to VB6Utils.StartOLEDragDrop.
    ''' </summary>
    Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub


    ''' <summary>
    ''' Base handling runs first, so WinForms DragDrop subscribers see the drop before
    ''' ProcessDragDrop dispatches the VB6 event.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ' vbEnter marks the drag entering the control; later moves arrive through OnDragOver with
        ' vbOver.
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no DragEventArgs, so VB6Utils.CreateDragEventArgs supplies one. This
        ' lets the leave case share ProcessDragOver, passing vbLeave.
        Dim data As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(data, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        ' Raises the shadowed GotFocus after the base event; LostFocus below follows the same
        ' order.
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' VB6 help takes precedence. The base HelpRequested handling runs only when
        ' VB6Utils.ShowHelp returns False; ShowHelp is given the application help file,
        ' HelpContextID and WhatsThisHelpID.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' KeyDown and KeyUp share DispatchKeyEvent and differ only in the event name passed.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' Key presses use a separate dispatcher that takes the KeyPressEventArgs directly.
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

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' The VB6 Click comes from the mouse-click override, after the base MouseClick event.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' MouseDown, MouseMove and MouseUp all go through DispatchMouseEvent and differ only in
        ' the event name passed.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Protected Overrides Sub OnScroll(e As EventArgs)
        MyBase.OnScroll(e)
        ' Scroll follows the base Scroll event; Change is raised separately, from ValueChanged in
        ' VB6Slider_ValueChanged.
        VB6EventDispatcher.Raise(Me, "Scroll")
    End Sub

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' DispatchValidate receives the same CancelEventArgs after base Validating has run.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Private Sub VB6Slider_ValueChanged(sender As Object, e As EventArgs) Handles MyBase.ValueChanged
        ' Follows the base ValueChanged event. It can fire after the value assignments in
        ' SetMinMax and in the Orientation setter, not only after user movement.
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub


    Public Shared Widening Operator CType(obj As VB6Slider) As VB6Variant
        ' Both conversions delegate to VB6Variant, so the slider can be stored in a variant and
        ' read back from it.
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(var As VB6Variant) As VB6Slider
        Return VB6Variant.ConvertToType(Of VB6Slider)(var)
    End Operator

    Private Sub ProcessDragDrop(e As DragEventArgs)
        ' Drops go to DispatchOLEDragDropEvent here.
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub


    Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub


    Sub SetFocus()
        ' VB6 SetFocus maps directly to Control.Focus.
        [Focus]()
    End Sub

    Private Sub SetMinMax(minValue As Integer, maxValue As Integer)
        ' Read through the shadowed Value, so currentValue is in caller terms under the old flag
        ' and range.
        Dim currentValue As Integer = Me.Value

        ' Invert min/max manually
        _minMaxInverted = (maxValue < minValue)

        ' The base TrackBar is given the pair in ascending order. Only _minMaxInverted remembers
        ' that the caller set them the other way round.
        If _minMaxInverted Then
            Dim oldMin As Integer = minValue
            minValue = maxValue
            maxValue = oldMin
        End If

        ' Minimum is assigned before Maximum. With the pair already ascending, the final base
        ' range runs from minValue to maxValue.
        MyBase.Minimum = minValue
        MyBase.Maximum = maxValue

        ' Clamps in ascending terms before reflecting. Example: with Min 0, Max 10 and Value 3,
        ' setting Min to 20 calls SetMinMax(20, 10). The base range is stored inverted as 10 to
        ' 20, and 3 is raised to 10. The shadowed setter stores 10 + 20 - 10 = 20, which reads
        ' back as Value 10.
        If currentValue < minValue Then
            currentValue = minValue
        ElseIf currentValue > maxValue Then
            currentValue = maxValue
        End If

        ' Goes through the shadowed Value, so AdjustValue applies the new flag and bounds. It can
        ' raise Change through ValueChanged.
        Me.Value = currentValue
    End Sub


    Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        ' Uses the same help file and IDs as OnHelpRequested.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub


    Sub ZOrder(Optional position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub


    ''' <summary>
    ''' Sempre retorna 1-FixedSingle. Atribuir um valor diferente de 1 dispara uma exceção.
    ''' </summary>
    <Browsable(False),
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     Obsolete("A propriedade BorderStyle não é suportada. Esta propriedade sempre retorna 1-FixedSingle. Atribuir um valor diferente de 1 dispara uma exceção."),
     VB6Annotation(WarningID:=VB6WarningID.ProgressBar_BorderStyle)>
    Public Shadows Property BorderStyle() As Integer
        Get
            Return 1 '1-FixedSingle
        End Get
        Set(value As Integer)
            If value <> 1 Then '1-FixedSingle
                VB6Errors.UnsupportedMember("A propriedade BorderStyle não é suportada. Esta propriedade sempre retorna 1-FixedSingle. Atribuir um valor diferente de 1 dispara uma exceção.")
            End If
        End Set
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            ' Container reads and writes both go through VB6Utils; no field here holds the
            ' container.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property


    ''' <summary>
    ''' Sempre retorna Nothing
    ''' </summary>
    <Browsable(False), Obsolete("A propriedade DataBindings não é suportada e sempre retorna Nothing."), VB6Annotation(WarningID:=VB6WarningID.DataBindings)>
    Public Shadows ReadOnly Property DataBindings() As VB6DataBindings
        Get
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' VB6BinaryProperty marks the image for ByteArray0 storage. Unlike MouseIcon, it has no setter
    ''' logic, so a change does not touch the cursor.
    ''' </summary>
    <Category("DragDrop"), DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon


    <Category("DragDrop"), DefaultValue(0)>
    Public Property DragMode() As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(value As DragModeConstants)
            ' Control_MouseMoveDD is the handler passed to SetDragMode. _dragMode is handed over
            ' too, instead of being assigned in this setter.
            VB6Utils.SetDragMode(Me, value, _dragMode, New MouseEventHandler(AddressOf Control_MouseMoveDD))
        End Set
    End Property


    ReadOnly Property GetNumTicks() As Integer

        Get
            ' Counts tick intervals in caller terms with integer division. Min 0, Max 10 and
            ' TickFrequency 3 give 10 \ 3 = 3. Because Max - Min keeps its sign, Min 10, Max 0 and
            ' frequency 2 give -5.
            Return (Max - Min) \ TickFrequency
        End Get

    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height() As Single Implements IVB6Control.Height
        Get
            ' Height, Left, Top and Width all delegate to VB6Utils getters and setters, which work
            ' in Single.
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property


    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Property HelpContextID As Integer Implements IVB6Control.HelpContextID


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            ' Returns the window handle as an Integer, obtained from VB6Utils.GetControlHandle.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            ' Index comes from VB6Utils.GetControlIndex and has no setter here.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Max() As Integer

        Get
            ' Returns the caller's Max, which is the base Minimum when the pair was stored
            ' swapped. CShort narrows the result to the Short range.
            Return CShort(If(_minMaxInverted, Minimum, Maximum))
        End Get


        Set(ByVal value As Integer)
            ' Keeps the caller's current Min and sends both values through SetMinMax, which may
            ' flip the inversion flag. The Min setter mirrors this, keeping Max.
            SetMinMax(Min, value)
        End Set

    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Min() As Integer

        Get
            ' Mirror of Max: when inverted, the caller's Min is held in the base Maximum.
            Return CShort(If(_minMaxInverted, Maximum, Minimum))
        End Get

        Set(ByVal value As Integer)
            SetMinMax(value, Max)
        End Set

    End Property


    <Browsable(False), DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)>
    Public Property MouseIcon() As Icon
        Get
            Return _mouseIcon
        End Get
        Set(value As Icon)
            ' The cursor is applied with the new icon and the current pointer before _mouseIcon is
            ' updated.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property


    <Browsable(False), DefaultValue(0)>
    Public Property MousePointer() As MSComctlLib.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(value As MSComctlLib.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property


    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            ' Name passes straight through to the base Control.Name.
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject() As TrackBar
        Get
            ' Returns the control itself typed as TrackBar, which exposes the base members the
            ' shadowed ones hide. Reading Value through it gives the stored value, without
            ' reflection.
            Return Me
        End Get
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."), VB6Annotation(WarningID:=VB6WarningID.Object)>
    Public ReadOnly Shadows Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property


    <Category("Behavior"), DefaultValue(0), Localizable(True)>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' AllowDrop is True for every mode except vbOLEDropNone. WinForms drag events, which
            ' feed OLEDragOver and OLEDragDrop, fire only when AllowDrop is True.
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property


    <Category("Appearance"), DefaultValue(0), Localizable(True)>
    Public Shadows Property Orientation() As OrientationConstants
        Get
            ' Any base orientation other than Horizontal is reported as vertical.
            If MyBase.Orientation = Windows.Forms.Orientation.Horizontal Then
                Return OrientationConstants.ccOrientationHorizontal
            Else
                Return OrientationConstants.ccOrientationVertical
            End If
        End Get
        Set(value As OrientationConstants)
            Select Case value
                Case OrientationConstants.ccOrientationHorizontal
                    ' Switching to horizontal leaves the stored base value alone. The reported
                    ' Value can still change, because AdjustValue reflects differently per
                    ' orientation.
                    MyBase.Orientation = Windows.Forms.Orientation.Horizontal
                Case OrientationConstants.ccOrientationVertical
                    MyBase.Orientation = Windows.Forms.Orientation.Vertical
                    ' When changing to vertical orientation RHT sets value to 0.
                    ' To avoid weird results when switching orientation while moving the slider
                    ' (drag and drop), assign the value to property Value. MyBase.Value is used
                    ' by the control internally (when dragging the slider).
                    Value = 0
                Case Else
                    ' Any value other than the two orientation constants goes to
                    ' InvalidPropertyValue, and the base orientation is left unchanged.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property


    ''' <summary>
    ''' Sempre retorna False. Atribuir True dispara uma exceção.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     Obsolete("A propriedade SelectRange não é suportada e sempre retorna False. Atribuir True dispara uma exceção."),
     VB6Annotation(WarningID:=VB6WarningID.Slider_SelectRange)>
    Public Property SelectRange() As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            If value Then
                VB6Errors.UnsupportedMember("A propriedade SelectRange não é suportada e sempre retorna False. Atribuir True dispara uma exceção.")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Sempre retorna 0. Atribuir um valor diferente de zero dispara uma exceção.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     Obsolete("A propriedade SelLength não é suportada e sempre retorna 0. Atribuir um valor diferente de zero dispara uma exceção."),
     VB6Annotation(WarningID:=VB6WarningID.Slider_SelLength)>
    Public Property SelLength() As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
            If value <> 0 Then
                VB6Errors.UnsupportedMember("A propriedade SelLength não é suportada e sempre retorna 0. Atribuir um valor diferente de zero dispara uma exceção.")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Sempre retorna 0. Atribuir um valor diferente de zero dispara uma exceção.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     Obsolete("A propriedade SelStart não é suportada e sempre retorna 0. Atribuir um valor diferente de zero dispara uma exceção."),
     VB6Annotation(WarningID:=VB6WarningID.Slider_SelStart)>
    Public Property SelStart() As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
            If value <> 0 Then
                VB6Errors.UnsupportedMember("A propriedade SelStart não é suportada e sempre retorna 0. Atribuir um valor diferente de zero dispara uma exceção.")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Sempre retorna "". Atribuir um valor diferente dispara uma exceção.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     Obsolete("A propriedade Text não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente dispara uma exceção."),
     VB6Annotation(WarningID:=VB6WarningID.Slider_Text)>
    Public Shadows Property Text() As String
        Get
            Return ""
        End Get
        Set(value As String)
            ' Both Nothing and the empty string pass without error, matching the empty string the
            ' getter returns.
            If Not String.IsNullOrEmpty(value) Then
                VB6Errors.UnsupportedMember("A propriedade Text não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Sempre retorna 0-AboveLeft. Atribuir um valor diferente de zero dispara uma exceção.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
     Obsolete("A propriedade TextPosition não é suportada e sempre retorna 0-AboveLeft. Atribuir um valor diferente de zero dispara uma exceção."),
     VB6Annotation(WarningID:=VB6WarningID.Slider_TextPosition)>
    Public Property TextPosition() As TextPositionConstants
        Get
            Return TextPositionConstants.sldAboveLeft
        End Get
        Set(value As TextPositionConstants)
            ' Compares with 0, the sldAboveLeft value that the getter returns.
            If value <> 0 Then
                VB6Errors.UnsupportedMember("A propriedade TextPosition não é suportada e sempre retorna 0-AboveLeft. Atribuir um valor diferente de zero dispara uma exceção.")
            End If
        End Set
    End Property


    <Category("Appearance"), DefaultValue(0), Localizable(True)>
    Public Shadows Property TickStyle() As TickStyleConstants
        Get
            ' Maps the base TickStyle; Both and any other base value are reported as sldBoth.
            Select Case MyBase.TickStyle
                Case Windows.Forms.TickStyle.None
                    Return TickStyleConstants.sldNoTicks
                Case Windows.Forms.TickStyle.TopLeft
                    Return TickStyleConstants.sldTopLeft
                Case Windows.Forms.TickStyle.BottomRight
                    Return TickStyleConstants.sldBottomRight
                Case Else
                    Return TickStyleConstants.sldBoth
            End Select
        End Get
        Set(value As TickStyleConstants)
            Select Case value
                Case TickStyleConstants.sldBottomRight
                    MyBase.TickStyle = Windows.Forms.TickStyle.BottomRight
                Case TickStyleConstants.sldTopLeft
                    MyBase.TickStyle = Windows.Forms.TickStyle.TopLeft
                Case TickStyleConstants.sldBoth
                    MyBase.TickStyle = Windows.Forms.TickStyle.Both
                Case TickStyleConstants.sldNoTicks
                    MyBase.TickStyle = Windows.Forms.TickStyle.None
                Case Else
                    ' Unrecognized constants go to InvalidPropertyValue, and the base tick style
                    ' is left unchanged.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            ' Tooltip text is read and written only through VB6Utils.GetTooltip and SetTooltip; no
            ' field here stores it.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property


    <Category("Behavior"), DefaultValue(0)>
    Public Shadows Property Value() As Integer
        Get
            ' Reads the base value and reflects it into caller terms. The clamping in AdjustValue
            ' keeps the result within the base range.
            Return AdjustValue(MyBase.Value)
        End Get
        Set(ByVal value As Integer)
            ' Reflects and clamps before storing, so an out-of-range Value lands at the nearer
            ' end. For example, with base 0 to 10, not inverted and horizontal, Value 15 stores
            ' 10.
            MyBase.Value = AdjustValue(value)
        End Set
    End Property


    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property


End Class
