Imports System.ComponentModel
Imports System.Windows.Forms
Imports VBLibrary.Events
Imports VBLibrary.VB6Utils
Imports VBLibrary.VB6Errors
Imports VBLibrary.MSComctlLib

''' <summary>
''' Represents a VB6 Control: ProgressBar.
''' </summary>
''' <remarks>
''' Visual Basic 6.0 Compability: The following properties are not supported:
''' Appearance, BorderStyle, Negotiate, Object, Orientation.
''' </remarks>
<DefaultEvent("MouseDown")> _
<ToolboxBitmap(GetType(ProgressBar))> _
<ToolboxItem(True)> _
<VB6Object("MSComctlLib.ProgressBar", AlternateName:="MSComctlLib.ProgCtrl.2", DefaultMember:="Value", IgnoreMembers:="Negotiate")> _
Public Class VB6ProgressBar
    Inherits Windows.Forms.ProgressBar
    Implements IVB6Control, IClassicDragDrop

#Region "Private Properties"
    Private _DragIcon As Bitmap
    Private _dragMode As VBRUN.DragModeConstants
    Private _HelpContextID As Integer
    Private _mouseIcon As System.Drawing.Icon
    Private _mousePointer As MSComctlLib.MousePointerConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _WhatsThisHelpID As Integer
#End Region

#Region "Support for Visual Basic 6.0 Events"
    ''' <summary>
    ''' Shadows hides the inherited Click so that VB6 code binds to this signature. It is raised
    ''' only from OnMouseClick.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler
    ''' <summary>
    ''' Hides the inherited DoubleClick path for VB6 code and is raised only from
    ''' OnMouseDoubleClick.
    ''' </summary>
    Public Shadows Event DblClick As VB6EventHandler
#End Region

#Region "Support for Visual Basic 6.0 DragDrop"
    ' Events
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    ''' <summary>
    ''' Raised for enter, over and leave, with the state telling them apart.
    ''' </summary>
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    ''' <summary>
    ''' Raised from OnMouseDown after the base handler.
    ''' </summary>
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler
    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler
#End Region

#Region "Support for Visual Basic 6.0 DragDrop"
    ''' <summary>
    ''' Handler passed to SetDragMode, and referenced nowhere else here. It checks on each mouse
    ''' move whether an automatic drag should begin.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Check automatic drag and drop operation
        CheckAutomaticDrag(Me, e, Nothing)
    End Sub
#End Region

#Region "Support for Visual Basic 6.0 Methods"
    ''' <summary>
    ''' Called with no argument, this begins a drag.
    ''' </summary>
    Public Overloads Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Omitted top, width and height arrive as Single.MinValue, the value VB6Utils.Move
    ''' receives for a missing argument.
    ''' </summary>
    Public Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, _
     Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Overloads Sub OLEDrag()
        ' Passes Nothing for the data, so the drag starts without an initial data object.
        StartOLEDragDrop(Me, Nothing)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        ' The base call comes first, so handlers on the inherited event run before the VB6
        ' event is dispatched.
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' Leave supplies no DragEventArgs, so a blank one is built. That lets the leave state
        ' go through the same DragOver dispatch as enter and over.
        Dim tmp As DragEventArgs = CreateDragEventArgs()
        ProcessDragOver(tmp, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base handler runs only when ShowHelp reports it did not show help. In that case
        ' HelpRequested subscribers still get the request; otherwise they are skipped.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' Raised from the mouse click override, so a click from the keyboard does not produce
        ' Click. The event is named by string, so the literal must match the declared event
        ' name.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' The string must match the DblClick declaration, as with Click.
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Dispara o evento para o código VB6
        DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Dispara o evento para o código VB6
        DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Dispara o evento para o código VB6
        DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        ' Drop handling is delegated, so the OLE drop event follows the same path as the other
        ' drag events.
        DispatchOLEDragDropEvent(Me, e)
    End Sub

    'Private Methods only called by DragDrop Events
    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        ' Every drag-over state goes through this one dispatch, so enter, over and leave share
        ' the same handling.
        DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Public Overloads Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        ' Uses the same help file and IDs as the F1 path in OnHelpRequested. Both read
        ' HelpContextID and WhatsThisHelpID at the moment help is shown.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' Position defaults to 0 when omitted.
    ''' </summary>
    Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub
#End Region

#Region "Support for Visual Basic 6.0 properties"
    ''' <summary>
    ''' Returns/sets a value that specifies how an object is displayed in its container.
    ''' </summary>
    Public Shadows Property Align() As VBRUN.AlignConstants
        Get
            Return AlignGet(Me)
        End Get
        Set(ByVal Value As VBRUN.AlignConstants)
            ' Reading Align goes through AlignGet and writing through AlignSet, so docking is
            ' handled by those helpers rather than by a field here.
            AlignSet(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value that determines whether an object is painted at 
    ''' run time with 3-D effects.
    ''' This property is always three dimensional.
    ''' Assigning any other value dispatches an exception.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.Appearance)> _
    Public Shadows Property Appearance As MSComctlLib.AppearanceConstants
        Get
            ' Constant regardless of any earlier assignment, since no field backs it.
            Return MSComctlLib.AppearanceConstants.cc3D
        End Get
        Set(ByVal Value As MSComctlLib.AppearanceConstants)
            ' Assigning cc3D, the only supported value, is accepted silently. This lets
            ' converted code that sets the default run unchanged.
            If Value <> MSComctlLib.AppearanceConstants.cc3D Then
                UnsupportedMember("A propriedade Appearance não é suportada. Atribuir zero dispara uma exceção.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the style of border for a Windows control.
    ''' This property always returns a 1-FixedSingle value.
    ''' Assign a value different of a 1 dispatches an exception.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade BorderStyle não é suportada. Esta propriedade sempre retorna 1-FixedSingle. Atribuir um valor diferente de 1 dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.ProgressBar_BorderStyle)> _
    Public Shadows Property BorderStyle() As Integer
        Get
            ' Constant, with no backing field.
            Return 1
        End Get
        Set(ByVal Value As Integer)
            ' Only the value the getter returns is accepted. Any other value is rejected.
            If Value <> 1 Then
                UnsupportedMember("A propriedade BorderStyle não é suportada. Esta propriedade sempre retorna 1-FixedSingle. Atribuir um valor diferente de 1 dispara uma exceção.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the container of a control.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Container() As Object Implements IVB6Control.Container
        Get
            Return GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            ' Moving the control to another container is delegated to ChangeContainer.
            ChangeContainer(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the icon displayed as the pointer in a drag-and-drop operation.
    ''' </summary>
    <Category("DragDrop")> _
    <DefaultValue(GetType(System.Drawing.Icon), CStr(Nothing))> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Overloads Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(ByVal Value As Bitmap)
            ' Only stored here. Nothing in this class applies it to the cursor.
            _DragIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value that determines whether manual or automatic drag mode 
    ''' is used.
    ''' </summary>
    <Category("DragDrop")> _
    <DefaultValue(VBRUN.DragModeConstants.vbManual)> _
    Public Overloads Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal Value As VBRUN.DragModeConstants)
            ' _dragMode is never assigned directly in this class, so the stored mode changes
            ' only through SetDragMode. The helper also receives the MouseMove handler used
            ' for automatic dragging.
            SetDragMode(Me, Value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the height of an object.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Height() As Single Implements IVB6Control.Height
        Get
            Return GetHeight(Me)
        End Get
        Set(ByVal value As Single)
            ' The value is in the form's VB6 units and is converted by SetHeight, not taken as
            ' pixels.
            SetHeight(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value associated with a Help topic.
    ''' </summary>
    <Category("Help")> _
    <DefaultValue(0)> _
    <Localizable(True)> _
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal Value As Integer)
            ' Only stored here and read when help is requested, so a change applies to the
            ' next request.
            _HelpContextID = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns a handle (from Microsoft Windows) to an object's window.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return GetControlHandle(Me)
        End Get
    End Property

    ''' <summary>
    ''' Returns the unique number that identifies a control
    ''' defined in a control array.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            ' Comes from the control array membership, not from a field stored here.
            Return GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Returns/sets the distance between the internal left edge of an object and
    ''' the left edge of its container.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Left() As Single Implements IVB6Control.Left
        Get
            Return GetLeft(Me)
        End Get
        Set(ByVal value As Single)
            ' Converted by SetLeft from the form's VB6 units.
            SetLeft(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the highest value for the value property
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Max() As Single
        Get
            ' Reads back as a whole number even if a fraction was assigned. Assigning 99.7
            ' returns 100.
            Return Maximum
        End Get
        Set(ByVal Value As Single)
            ' CInt rounds to the nearest even integer, so 10.5 becomes 10 and 11.5 becomes 12.
            ' A value outside the Int32 range overflows. The base Maximum rejects negatives
            ' and lowers Minimum when the new maximum is below it.
            Maximum = CInt(Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the lower bound value for the value property.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Min() As Single
        Get
            Return Minimum
        End Get
        Set(ByVal Value As Single)
            ' Uses the same CInt rounding as Max. The base Minimum rejects negatives and
            ' raises Maximum when the new minimum is above it, so setting Min before Max never
            ' fails on ordering alone.
            Minimum = CInt(Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a custom mouse icon.
    ''' </summary>
    <Browsable(False)> _
    <DefaultValue(GetType(System.Drawing.Icon), CStr(Nothing))> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Overloads Property MouseIcon() As System.Drawing.Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            ' Set the mouse cursor
            SetMouseCursor(Me, _mousePointer, Value)
            ' SetMouseCursor runs with the current MousePointer before the field is stored. If
            ' it throws, the previous icon is kept.
            _mouseIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the type of mouse pointer displayed when over part of an 
    ''' object at run time.
    ''' </summary>
    <Browsable(False)> _
    <DefaultValue(GetType(MSComctlLib.MousePointerConstants), "0")> _
    Public Overloads Property MousePointer As MSComctlLib.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As MSComctlLib.MousePointerConstants)
            SetMouseCursor(Me, value, _mouseIcon)
            ' Uses the new pointer with the stored icon, so the pointer and the icon can be
            ' set in either order and the cursor reflects both.
            _mousePointer = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the name used in code to identify an object.
    ''' </summary>
    Public Overloads Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            ' Passes straight to the base Name, so the VB6 name and the designer name stay the
            ' same.
            MyBase.Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets a value that specifies if the control can be updated using 
    ''' bitwise block transfers.
    ''' Since this property is always False, assign a True value dispatches an
    ''' exception.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade Negotiate não é suportada. Esta propriedade sempre retorna False. Atribuir True dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.ProgressBar_Negotiate)> _
    Public Shadows Property Negotiate As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            ' Assigning False matches the getter and does nothing. Only True is rejected.
            If value Then
                UnsupportedMember("A propriedade Negotiate não é suportada. Esta propriedade sempre retorna False. Atribuir True dispara uma exceção.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the base .NET Framework object.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property NetObject() As Windows.Forms.ProgressBar
        Get
            ' The same instance, exposed under the base type.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Returns a reference to a control object.
    ''' That's all you can do with this property.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."), VB6Annotation(WarningID:=VB6WarningID.Object)> _
    Public ReadOnly Property [Object]() As Object
        Get
            ' Returns the control itself rather than a separate wrapped object.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Returns/sets how a target control handles dropped OLE objects.
    ''' </summary>
    <Category("Behavior")> _
    <DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone)> _
    <Localizable(True)> _
    Public Overloads Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal Value As VBRUN.OLEDropConstants)
            _oleDropMode = Value
            ' Any nonzero drop mode turns AllowDrop on, and only zero leaves the control
            ' refusing drops.
            AllowDrop = CBool(Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the orientation of a ProgressBar control.
    ''' This property always returns a 0-Horizontal value.
    ''' Assign a value different of a zero dispatches an exception.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("A propriedade Orientation não é suportada. Esta propriedade sempre retorna 0-Horizontal. Atribuir um valor diferente de zero dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.ProgressBar_Orientation)> _
    Public Shadows Property Orientation() As Integer
        Get
            Return 0
        End Get
        Set(value As Integer)
            ' Zero, the only value the getter reports, is accepted as a no-op. Any other value
            ' is rejected.
            If value <> 0 Then
                UnsupportedMember("A propriedade Orientation não é suportada. Esta propriedade sempre retorna 0-Horizontal. Atribuir um valor diferente de zero dispara uma exceção.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns a reference to the parent form of a control.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Returns/sets whether the control shows its progress in blocks or smoothly.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Scrolling() As ScrollingConstants
        Get
            ' Both Continuous and Marquee report smooth scrolling, since any Style other than
            ' Blocks falls to the Else branch.
            If Style = ProgressBarStyle.Blocks Then
                Return ScrollingConstants.ccScrollingStandard
            Else
                Return ScrollingConstants.ccScrollingSmooth
            End If
        End Get
        Set(ByVal Value As ScrollingConstants)
            Select Case Value
                Case ScrollingConstants.ccScrollingStandard
                    Style = ProgressBarStyle.Blocks
                Case ScrollingConstants.ccScrollingSmooth
                    Style = ProgressBarStyle.Continuous
                ' Any other value is reported as invalid and Style is left unchanged.
                Case Else
                    InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the text to display when the mouse is held over a control
    ''' at run time.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            Return GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            ' Stored through SetTooltip rather than on this control.
            SetTooltip(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the distance between the internal top edge of an object and 
    ''' the top edge of its container.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Top() As Single Implements IVB6Control.Top
        Get
            Return GetTop(Me)
        End Get
        Set(ByVal value As Single)
            ' Converted by SetTop from the form's VB6 units.
            SetTop(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the current position of the control.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Value() As Single
        Get
            ' The Integer is widened to Single, which is exact only up to 16,777,216. Above
            ' that, 16,777,217 reads back as 16,777,216.
            Return MyBase.Value
        End Get
        Set(ByVal Value As Single)
            ' Rounds with CInt before assigning, so 49.5 becomes 50 and 50.5 becomes 50. The
            ' base setter throws when the rounded value lies outside Minimum..Maximum.
            MyBase.Value = CInt(Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the Help context ID for an object's What's This Help topic.
    ''' </summary>
    <Category("Help")> _
    <DefaultValue(0)> _
    <Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            ' Only stored here and read at help time, like HelpContextID.
            _WhatsThisHelpID = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the width of an object.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Width() As Single Implements IVB6Control.Width
        Get
            Return GetWidth(Me)
        End Get
        Set(ByVal value As Single)
            ' Converted by SetWidth from the form's VB6 units.
            SetWidth(Me, value)
        End Set
    End Property
#End Region

#Region "Support for Visual Basic 6.0 conversion operators (from/to Variant data type)"
    Public Shared Widening Operator CType(ByVal obj As VB6ProgressBar) As VB6Variant
        ' Allows the control to be assigned to a VB6Variant implicitly.
        Return VB6Variant.ConvertFromType(Of VB6ProgressBar)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ProgressBar
        ' The reverse conversion, from a VB6Variant back to the control, is also implicit.
        Return VB6Variant.ConvertToType(Of VB6ProgressBar)(var)
    End Operator
#End Region

End Class
