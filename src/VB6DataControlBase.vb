' Base UserControl for VB6-style data controls: it lays out four navigator buttons around a
' position label, shadows the VB6 appearance properties so that they reach that label, and routes
' VB6 members such as Move, Drag, ZOrder, help and geometry to VB6Utils. Subclasses fill in the
' empty overridable hooks for creating and closing the recordset and for moving values to and from
' bound controls. ObjectIsInitializing stays True until EndInit runs. Refresh clears
' RefreshPending, calls CreateTheRecordset and then redoes the layout. Destroying the handle sets
' HandleHasBeenDestroyed and calls CloseTheRecordset.
Option Strict On

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports VBLibrary.Events

''' <summary>
''' Ancestor of VB6 data controls
''' </summary>
<ToolboxItem(False)>
Partial Public Class VB6DataControlBase
    Inherits UserControl
    Implements IVB6Control, IVB6DataSource, IClassicDragDrop, ISupportInitialize

#Region "Indexers"

    Private _DragIcon As Bitmap

    Private _HelpContextID As Integer

    ''' <summary>
    ''' Starts True, and within this class only Refresh sets it to False.
    ''' </summary>
    Public Property RefreshPending As Boolean = True
    Private _WhatsThisHelpID As Integer

#End Region


#Region "Constructors"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised only through OnDataSourceOpen and OnDataSourceClose, so subclasses signal the data
    ''' source's lifecycle by calling those methods.
    ''' </summary>
    Public Event DataSourceClose As EventHandler Implements IVB6DataSource.DataSourceClose
    Public Event DataSourceOpen As EventHandler Implements IVB6DataSource.DataSourceOpen
    ''' <summary>
    ''' No RaiseEvent here: OnMouseDoubleClick passes the name "DblClick" to
    ''' VB6EventDispatcher.Raise, so renaming this event breaks that call.
    ''' </summary>
    Public Event DblClick As VB6EventHandler
    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    ''' <summary>
    ''' These three are raised by VB6Utils.DispatchMouseEvent using the strings "MouseDown",
    ''' "MouseMove" and "MouseUp", which must match the event names.
    ''' </summary>
    Public Event MouseDown As VB6MouseEventHandler
    Public Event MouseMove As VB6MouseEventHandler
    Public Event MouseUp As VB6MouseEventHandler

#End Region

#Region "Fields"


    '''<summary>
    ''' Used during control initialization.
    ''' </summary>
    Protected Friend ObjectIsInitializing As Boolean = True

    ' True if control handle has been destroyed
    ' Important when containers are destroyed and recreated (e.g. in
    ' control arrays)
    Protected HandleHasBeenDestroyed As Boolean

    ''' <summary>
    ''' Backing store for the shadowed BackColor, so assigning BackColor here leaves the inherited
    ''' UserControl.BackColor untouched.
    ''' </summary>
    Private _backColor As Color = SystemColors.Window

#End Region

#Region "Methods"

    ''' <summary>
    ''' Empty, because ObjectIsInitializing is already True from its field initializer.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit

    End Sub

    ''' <summary>
    ''' Called from OnHandleDestroyed; the base does nothing, so a subclass that opens a recordset
    ''' should override this to close it.
    ''' </summary>
    Protected Overridable Sub CloseTheRecordset()
    End Sub

    ''' <summary>
    ''' Wired up by VB6Utils.SetDragMode from the DragMode setter; on each mouse move it lets
    ''' VB6Utils decide whether to start an automatic drag.
    ''' </summary>
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Called by Refresh before the layout is redone.
    ''' </summary>
    Protected Overridable Sub CreateTheRecordset()

    End Sub

    Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Overrides should call this base version, because it is the only place that clears
    ''' ObjectIsInitializing.
    ''' </summary>
    Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        ObjectIsInitializing = False
    End Sub

    Friend Overridable Sub FirePendingReposition()

    End Sub

    ''' <summary>
    ''' Omitted arguments reach VB6Utils.Move as Single.MinValue.
    ''' </summary>
    Public Sub Move(left As Single,
            Optional top As Single = Single.MinValue,
            Optional width As Single = Single.MinValue,
            Optional height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub


    Protected Overridable Sub OnDataSourceClose()
        RaiseEvent DataSourceClose(Me, EventArgs.Empty)
    End Sub

    Protected Overridable Sub OnDataSourceOpen()
        RaiseEvent DataSourceOpen(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The base handler runs first, then the flag is set, and only after that is the recordset
    ''' closed.
    ''' </summary>
    Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
        MyBase.OnHandleDestroyed(e)

        ' Database controls can cause container to be recreated.
        ' Ensure that recordset is closed before, to prevent further
        ' requests to underlying data source.
        HandleHasBeenDestroyed = True
        CloseTheRecordset()
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' Falls back to the standard WinForms help only when VB6Utils.ShowHelp reports that it did
        ' not handle the request.
        Dim handled As Boolean = VB6Utils.ShowHelp(Me,
                VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
        If (Not handled) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ''' <summary>
    ''' In this handler and the mouse handlers below, the base call comes first, so the standard
    ''' WinForms events fire before the VB6-style ones.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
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

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)

        ' Hide navigation labels if very small size
        Dim buttonSize = MinimumSize.Width\4
        Dim buttonHeight = ClientSize.Height
        btnMoveFirst.SetBounds(0, 0, buttonSize, buttonHeight)
        btnMovePrevious.SetBounds(btnMoveFirst.Right, 0, buttonSize, buttonHeight)
        ' With MinimumSize.Width 100 and ClientSize 300x20, buttonSize is 25: First covers 0-25,
        ' Previous 25-50, Next 250-275 and Last 275-300.
        btnMoveNext.SetBounds(ClientSize.Width - buttonSize*2, 0, buttonSize, buttonHeight)
        btnMoveLast.SetBounds(btnMoveNext.Right, 0, buttonSize, buttonHeight)
        ' In that example the label starts at 50 and is 200 wide, so it ends at 250, right where
        ' Next begins. At widths up to MinimumSize.Width it is hidden instead.
        If (ClientSize.Width > MinimumSize.Width) Then
            lblPosition.SetBounds(btnMovePrevious.Right, 0,
                    ClientSize.Width - MinimumSize.Width, buttonHeight)
            lblPosition.Visible = True
        Else
            lblPosition.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Order matters: RefreshPending is cleared before CreateTheRecordset runs, and the layout is
    ''' recomputed afterwards.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshPending = False
        CreateTheRecordset()
        ' This should retrigger the navigator buttons to update Left, Top etc.
        OnResize(EventArgs.Empty)
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me,
                VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub


    Protected Overridable Sub UpdateBoundControl(ctrl As IVB6BoundControl)

    End Sub

    ''' <summary>
    ''' The explicit interface member forwards to the protected overridable one, so subclasses
    ''' override UpdateBoundControl rather than the interface member.
    ''' </summary>
    Private Sub IVB6DataSource_UpdateBoundControl(ctrl As IVB6BoundControl) Implements IVB6DataSource.UpdateBoundControl
        Me.UpdateBoundControl(ctrl)
    End Sub

    ''' <summary>
    ''' Skips Nothing entries and controls without a RealDataSource. Each control is handed to its
    ''' own RealDataSource, which need not be this control.
    ''' </summary>
    Public Sub UpdateDataSource()
        For Each ctrl As IVB6BoundControl In BoundControls
            If (ctrl IsNot Nothing AndAlso ctrl.RealDataSource IsNot Nothing) Then
                ctrl.RealDataSource.UpdateDataSource(ctrl)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Per-control hook reached through IVB6DataSource.UpdateDataSource; it is distinct from the
    ''' public parameterless overload that loops over BoundControls.
    ''' </summary>
    Protected Overridable Sub UpdateDataSource(ctrl As IVB6BoundControl)

    End Sub

    Private Sub IVB6DataSource_UpdateDataSource(ctrl As IVB6BoundControl) Implements IVB6DataSource.UpdateDataSource
        Me.UpdateDataSource(ctrl)
    End Sub

    Public Sub ZOrder(Optional position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region

#Region "Properties"

#Region "Common VB6 properties"

    Public Property Align As VBRUN.AlignConstants
        Get
            Return VB6Utils.AlignGet(Me)
        End Get
        Set(value As VBRUN.AlignConstants)
            VB6Utils.AlignSet(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Shadows the inherited property; the value is kept in _backColor and copied only to
    ''' lblPosition.
    ''' </summary>
    <Category("Appearance")>
    <Localizable(True)>
    Public Overloads Property BackColor() As Color
        Get
            Return _backColor
        End Get
        Set(value As Color)
            _backColor = value
            lblPosition.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' The same list instance is returned on every access, including through
    ''' IVB6DataSource.BoundControls, so callers register and remove bound controls by changing it
    ''' directly.
    ''' </summary>
    Private _boundControls As New List(Of IVB6BoundControl)

    Protected ReadOnly Property BoundControls As List(Of IVB6BoundControl) Implements IVB6DataSource.BoundControls
        Get
            Return _boundControls
        End Get
    End Property

    <Category("Appearance")>
    <DefaultValue("")>
    <Localizable(True)>
    Public Property Caption As String
        Get
            ' The caption is the text of the position label itself; there is no separate field.
            Return lblPosition.Text
        End Get
        Set(value As String)
            lblPosition.Text = VB6Support.FixNullString0(value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property


    <Category("DragDrop")>
    <DefaultValue(GetType(Drawing.Icon), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(d As Bitmap)
            _DragIcon = d
        End Set
    End Property

    Private _dragMode As VBRUN.DragModeConstants

    <Category("DragDrop")>
    <DefaultValue(VBRUN.DragModeConstants.vbManual)>
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return (_dragMode)
        End Get
        Set(newValue As VBRUN.DragModeConstants)
            ' The setter never assigns _dragMode itself; it passes the field, the new value and
            ' the mouse-move handler to VB6Utils.SetDragMode.
            VB6Utils.SetDragMode(Me, newValue, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ''' <summary>
    ''' Captures the base font when the field initializers run, so it is not updated later when the
    ''' base Font changes.
    ''' </summary>
    Private _font As Font = MyBase.Font

    <Category("Appearance")>
    <Localizable(True)>
    Public Overloads Property Font As Font
        Get
            Return _font
        End Get
        Set(value As Font)
            ' Like BackColor and ForeColor, this stores the value and pushes it only to
            ' lblPosition; the navigator buttons keep their own font.
            _font = value
            lblPosition.Font = value
        End Set
    End Property

    Private _foreColor As Color = SystemColors.ControlText

    <Category("Appearance")>
    <Localizable(True)>
    Public Overloads Property ForeColor() As Color
        Get
            Return _foreColor
        End Get
        Set(value As Color)
            _foreColor = value
            lblPosition.ForeColor = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Height As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property


    <Category("Help")>
    <Localizable(True)>
    <DefaultValue(0)>
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(value As Integer)
            _HelpContextID = value
        End Set
    End Property


    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property


    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    Public Overloads Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property


    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property


    <Category("Misc")>
    Public Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            ' The same text is also set on every navigator button and on the label, so hovering
            ' over any child shows it.
            VB6Utils.SetTooltip(Me, value)
            ToolTip1.SetToolTip(btnMoveFirst, value)
            ToolTip1.SetToolTip(btnMovePrevious, value)
            ToolTip1.SetToolTip(btnMoveNext, value)
            ToolTip1.SetToolTip(btnMoveLast, value)
            ToolTip1.SetToolTip(lblPosition, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' The base returns Nothing and discards assignments; subclasses that own a recordset must
    ''' override both accessors.
    ''' </summary>
    Protected Overridable Property UnderlyingRecordset As Object Implements IVB6DataSource.UnderlyingRecordset
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    <Category("Help")>
    <Localizable(True)>
    <DefaultValue(0)>
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property


    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Width As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property


#End Region

#End Region


End Class
