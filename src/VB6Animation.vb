' Hosts the native SysAnimate32 common control inside a Windows Forms user control and exposes the
' members of a classic animation control. Open, Play, Stop and Close pass a HandleRef to the
' control's window to APIWrappers. AutoPlay, BackStyle and Center are kept in fields and turned
' into window style bits in CreateParams, so changing any of them recreates the window. The mouse,
' focus, drag and validation overrides call the base handler first and then forward to
' VB6EventDispatcher or VB6Utils, which raise the classic events. Position, size, container,
' tooltip and help are delegated to VB6Utils helpers.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports VBLibrary.Events
Imports VBLibrary.VBRUN
Imports VBLibrary.MSComCtl2

<DefaultEvent("Click")>
<VB6Object("MSComCtl2.Animation", IgnoreMembers:="Appearance|BorderStyle|FullWidth|FullHeight|Negotiate|Orig.+")>
Partial Public Class VB6Animation
    Inherits UserControl
    Implements IVB6Control
    Implements IClassicDragDrop

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        '-> This call required by Windows Form Designer

        'Setup default properties

        'Change the style of the control to match the previous behavior
        'This old control had some different rules regarding Focus and Drawing
        SetStyle(ControlStyles.Selectable, False)
        ' The control cannot be selected to take focus, and it repaints whenever its size changes.
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.SupportsTransparentBackColor, False)

        'Ensure that we have loaded the necessary version of the library
        APIWrappers.LoadCommonControlsLib()

    End Sub

    ''' <summary>
    ''' The overrides below pass event names as strings ("Click", "MouseDown", "GotFocus" and so
    ''' on), so these declarations and those strings have to be kept in step.
    ''' </summary>
    Public Event Click As VB6EventHandler
    Public Event DblClick As VB6EventHandler
    ''' <summary>
    ''' These two events satisfy IClassicDragDrop and are separate from the OLE drag events declared
    ''' further down.
    ''' </summary>
    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Shadows Event GotFocus As VB6EventHandler
    Public Shadows Event LostFocus As VB6EventHandler
    Public Event MouseDown As VB6MouseEventHandler
    Public Event MouseMove As VB6MouseEventHandler
    Public Event MouseUp As VB6MouseEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' Unloads the current clip from the native control, then invalidates so that the area the last
    ''' frame covered is repainted.
    ''' </summary>
    Public Sub Close()
        APIWrappers.UnloadAnimation(New HandleRef(Me, Handle))
        Invalidate()
    End Sub

    ''' <summary>
    ''' This is not wired up here; DragMode's setter hands it to VB6Utils.SetDragMode by AddressOf,
    ''' and each mouse move is then checked for starting an automatic drag.
    ''' </summary>
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Only left is required. Each omitted argument defaults to Single.MinValue and is passed
    ''' unchanged to VB6Utils.Move.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Of VB6Animation)(Me, left, top, width, height)
    End Sub

    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Each drag override lets the base class raise its Windows Forms event first, then forwards
    ''' the same arguments to the classic OLE dispatch.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' OnDragLeave receives no DragEventArgs, so an empty set is built to go with the vbLeave
        ' state.
        Dim args As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(hlpevent As System.Windows.Forms.HelpEventArgs)
        ' The base help handling runs only when VB6Utils.ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(hlpevent)
        End If
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Protected Overrides Sub OnMouseClick(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' Click is raised from OnMouseClick rather than OnClick, so it follows a mouse click on
        ' the control.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' The same CancelEventArgs is passed on, so a Cancel set during dispatch keeps focus here,
        ' as in normal Windows Forms validation.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' These conversions let the control be assigned to and from VB6Variant, going through
    ''' VB6Variant's generic converters.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6Animation) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Animation
        Return VB6Variant.ConvertToType(Of VB6Animation)(var)
    End Operator

    Public Sub Open(fileName As String)
        ' A missing path is reported through VB6Errors.FileNotFound before the load is attempted.
        If (Not IO.File.Exists(fileName)) Then
            VB6Errors.FileNotFound(Nothing)
        End If

        APIWrappers.LoadAnimation(New HandleRef(Me, Handle), fileName)
    End Sub

    ''' <summary>
    ''' All three arguments are optional, and the defaults (-1, 0, -1) are passed unchanged to
    ''' APIWrappers.StartPlay.
    ''' </summary>
    Public Sub Play(Optional repeatCount As Short = -1, Optional startFrame As Short = 0, Optional endFrame As Short = -1)
        APIWrappers.StartPlay(New HandleRef(Me, Handle), repeatCount, startFrame, endFrame)
    End Sub

    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Public Shadows Sub SetFocus()
        Focus()
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' The name is bracketed because Stop is a Visual Basic keyword; Shadows hides any inherited
    ''' member of the same name.
    ''' </summary>
    Public Shadows Sub [Stop]()
        APIWrappers.StopPlay(New HandleRef(Me, Handle))
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

    <Category("Appearance"), DefaultValue(False), Localizable(True)>
    Public Property AutoPlay() As Boolean
        Get
            Return _autoPlay
        End Get
        Set(ByVal value As Boolean)
            ' Returning early when the value is unchanged avoids needlessly destroying and
            ' rebuilding the native window. RecreateHandle is needed because the style is read
            ' only when the window is created. A clip opened on the old window is not reloaded by
            ' this code.
            If _autoPlay = value Then Return
            _autoPlay = value
            RecreateHandle()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(BackStyleConstants.cc2BackstyleTransparent), Localizable(True)>
    Public Property BackStyle() As BackStyleConstants
        Get
            Return _backStyle
        End Get
        Set(ByVal value As BackStyleConstants)
            If _backStyle = value Then Return
            _backStyle = value
            RecreateHandle()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(False), Localizable(True)>
    Public Property Center() As Boolean
        Get
            Return _center
        End Get
        Set(ByVal value As Boolean)
            If _center = value Then Return
            _center = value
            RecreateHandle()
        End Set
    End Property

    Private _autoPlay As Boolean
    ''' <summary>
    ''' All three fields are read in CreateParams, so they must hold their values before a
    ''' RecreateHandle call.
    ''' </summary>
    Private _backStyle As BackStyleConstants
    Private _center As Boolean

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Setting ClassName makes Windows Forms create the native animation window instead of
            ' a plain user-control window.
            cp.ClassName = "SysAnimate32"

            ' Center adds bit 1, a transparent BackStyle adds 2 and AutoPlay adds 4, while 8 is
            ' always added. For example, Center True with a transparent background and AutoPlay
            ' False adds 1 + 2 + 8 = 11 to the base style.
            If Center Then cp.Style = cp.Style Or 1
            If BackStyle = BackStyleConstants.cc2BackstyleTransparent Then cp.Style = cp.Style Or 2
            If AutoPlay Then cp.Style = cp.Style Or 4
            cp.Style = cp.Style Or 8

            Return cp
        End Get
    End Property

    <DefaultValue(GetType(Icon), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Shadows Property DragIcon() As System.Drawing.Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(ByVal iconObj As System.Drawing.Bitmap)
            ' The bitmap is only stored here and is not validated or copied.
            _DragIcon = iconObj
        End Set
    End Property
    Private _DragIcon As System.Drawing.Bitmap

    <DefaultValue(DragModeConstants.vbManual)>
    Public Shadows Property DragMode() As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal mode As DragModeConstants)
            ' The helper receives the new mode, the current backing field and the mouse-move
            ' handler; this setter does not assign _dragMode itself.
            VB6Utils.SetDragMode(Me, mode, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Private _dragMode As DragModeConstants

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height() As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Category("Help")>
    <DefaultValue(0)>
    <Localizable(True)>
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal value As Integer)
            _HelpContextID = value
        End Set
    End Property
    Private _HelpContextID As Integer

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            ' The handle comes through VB6Utils as an Integer rather than the IntPtr from Handle.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            ' Read-only, because the index is looked up by VB6Utils rather than stored on the
            ' control.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    Public Overloads Property Name() As String Implements IVB6Control.Name
        Get
            ' Forwards to the base Name so that the property can implement IVB6Control.Name.
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle.")>
    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    Public ReadOnly Property [Object]() As Object
        Get
            ' Always returns the control itself; the Obsolete and VB6Annotation attributes flag
            ' every use.
            Return Me
        End Get
    End Property

    <Category("Behavior")>
    <DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone)>
    <Localizable(True)>
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal Value As VBRUN.OLEDropConstants)
            _oleDropMode = Value
            ' AllowDrop is true for every mode except vbOLEDropNone, and the drag overrides above
            ' receive drop events only while it is true.
            Me.AllowDrop = (Value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property
    Private _oleDropMode As VBRUN.OLEDropConstants

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Category("Misc")>
    <DefaultValue("")>
    <Localizable(True)>
    Public Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            ' The tooltip text is not kept on this control; VB6Utils gets and sets it.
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
        Set(value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    <Category("Help")>
    <DefaultValue(0)>
    <Localizable(True)>
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            ' Both help IDs are passed, together with App6.HelpFile, to ShowHelp in
            ' OnHelpRequested and to ShowWhatsThisHelp.
            _WhatsThisHelpID = value
        End Set
    End Property
    Private _WhatsThisHelpID As Integer

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

End Class
