' Serves as the base for controls that wrap a real Windows Forms control held in InnerControl,
' which is what the user actually sees. Once initialization ends, the wrapper itself is hidden,
' shrunk to 2x2 and placed at the inner control's location. Events fired by InnerControl are
' forwarded by name, through a shared dispatcher or VB6Utils helpers, together with the wrapper as
' the source. Most appearance and layout properties shadow the base members and read or write
' InnerControl, with positions and sizes converted between pixels and VB6 units by VB6Utils.
' InnerControl must be assigned before EndInit, because several setters store or drop values while
' the initializing flag is set, and EndInit replays the cursor, tooltip and drag-mode state.
Imports VBLibrary.VBRUN
Imports System.ComponentModel

Public MustInherit Class VB6ControlWrapper
    Inherits System.Windows.Forms.Control
    Implements IVB6Control
    Implements ISupportInitialize
    Implements IClassicDragDrop

    ''' <summary>
    ''' The handlers below never use RaiseEvent on these events; they pass the wrapper and a name
    ''' string to the dispatcher, and those strings are these event names, for example
    ''' InnerControl.DoubleClick goes out as "DblClick".
    ''' </summary>
    Public Event Click As Events.VB6EventHandler
    Public Event DblClick As Events.VB6EventHandler
    ''' <summary>
    ''' DragDrop and DragOver also satisfy the IClassicDragDrop interface, unlike the other events
    ''' here.
    ''' </summary>
    Public Event DragDrop As Events.VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Event DragOver As Events.VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Event GotFocus As Events.VB6EventHandler
    Public Event KeyDown As Events.VB6KeyEventHandler
    Public Event KeyPress As Events.VB6KeyPressEventHandler
    Public Event KeyUp As Events.VB6KeyEventHandler
    Public Event LostFocus As Events.VB6EventHandler
    Public Event MouseDown As Events.VB6MouseEventHandler
    Public Event MouseMove As Events.VB6MouseEventHandler
    Public Event MouseUp As Events.VB6MouseEventHandler
    Public Event Validate As Events.VB6CancelEventHandler

    Private _DragIcon As Bitmap
    Private _HelpContextID As Integer
    Private _WhatsThisHelpID As Integer
    ''' <summary>
    ''' Because this is WithEvents, the Handles clauses below follow whatever control is assigned
    ''' here; assigning a new control detaches the handlers from the old one and attaches them to
    ''' the new one.
    ''' </summary>
    Protected Friend WithEvents InnerControl As Control
    Private _dragMode As DragModeConstants
    Private _mouseIcon As Icon
    Private _mousePointer As Integer
    ''' <summary>
    ''' Starts True so setters called by designer code before EndInit are deferred or ignored; only
    ''' EndInit sets it to False, and nothing in this class sets it back.
    ''' </summary>
    Private _objectIsInitializing As Boolean = True
    ''' <summary>
    ''' Holds the tooltip only during initialization; after EndInit the property reads and writes
    ''' InnerControl through VB6Utils and leaves this field as it was.
    ''' </summary>
    Private _toolTipText As String = ""

    ''' <summary>
    ''' Protected and empty, so only subclasses construct it, and InnerControl stays Nothing until
    ''' one of them assigns it.
    ''' </summary>
    Protected Sub New()
    End Sub

#Region "Eventos internos do objeto"

    ''' <summary>
    ''' Each handler in this region returns early once the wrapper is disposed, so events the inner
    ''' control still fires during teardown are not forwarded; sender and plain EventArgs are
    ''' discarded, and only the wrapper and the event name are passed on.
    ''' </summary>
    Private Sub Object_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerControl.Click
        If Me.IsDisposed Then
            Exit Sub
        End If
        VBLibrary.Events.VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    ''' <summary>
    ''' The .NET DoubleClick is renamed here to the VB6 name "DblClick".
    ''' </summary>
    Private Sub Object_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerControl.DoubleClick
        If Me.IsDisposed Then
            Exit Sub
        End If
        VBLibrary.Events.VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Private Sub Object_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerControl.GotFocus
        If Me.IsDisposed Then
            Exit Sub
        End If
        VBLibrary.Events.VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ''' <summary>
    ''' KeyDown and KeyUp share one helper, distinguished only by the name string, and the original
    ''' KeyEventArgs object is passed through.
    ''' </summary>
    Private Sub Object_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InnerControl.KeyDown
        If Me.IsDisposed Then
            Exit Sub
        End If
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    ''' <summary>
    ''' KeyPress uses its own helper, which takes no event name.
    ''' </summary>
    Private Sub Object_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles InnerControl.KeyPress
        If Me.IsDisposed Then
            Exit Sub
        End If
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Private Sub Object_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InnerControl.KeyUp
        If Me.IsDisposed Then
            Exit Sub
        End If
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Private Sub Object_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles InnerControl.LostFocus
        If Me.IsDisposed Then
            Exit Sub
        End If
        VBLibrary.Events.VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ''' <summary>
    ''' The mouse helper takes the name as its last argument, unlike the key helper, which takes it
    ''' second.
    ''' </summary>
    Private Sub Object_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InnerControl.MouseDown
        If Me.IsDisposed Then
            Exit Sub
        End If
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Private Sub Object_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InnerControl.MouseMove
        If Me.IsDisposed Then
            Exit Sub
        End If
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Private Sub Object_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InnerControl.MouseUp
        If Me.IsDisposed Then
            Exit Sub
        End If
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    ''' <summary>
    ''' Validating is forwarded as Validate with the same CancelEventArgs object, which Windows
    ''' Forms checks for Cancel after the handlers return.
    ''' </summary>
    Private Sub Object_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles InnerControl.Validating
        If Me.IsDisposed Then
            Exit Sub
        End If
        VB6Utils.DispatchValidate(Me, e)
    End Sub

#End Region

#Region "Drag & drop"

    ''' <summary>
    ''' Not wired by Handles; it is attached only as the delegate given to VB6Utils.SetDragMode,
    ''' both from EndInit and from the DragMode setter.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Called with no argument, this begins a drag, because the default action is vbBeginDrag.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As DragConstants = DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

#End Region

    ''' <summary>
    ''' Does nothing; all deferred state is handled in EndInit.
    ''' </summary>
    Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    ''' <summary>
    ''' The flag is cleared first so the property reassignments below get past the
    ''' ObjectIsInitializing guards and reach InnerControl.
    ''' </summary>
    Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        _objectIsInitializing = False

        ' Faz com que o controle fique invisível, já que quem assume a 
        ' responsabilidade de exibi-lo é o InnerControl.
        MyBase.Visible = False
        ' The location is copied from InnerControl so the hidden 2x2 wrapper sits where the
        ' visible control is; this line throws if InnerControl was never assigned.
        Me.Size = New Size(2, 2)
        Me.Location = Me.InnerControl.Location

        ' Define a propriedade Dock como None, de forma que o container não
        ' use essa propriedade para reposicionar e redimensionar o controle.
        ' Essa propriedade pode ser usada a nível de designer, mas não é
        ' possível restaurar ela no EndInit porque isso demandaria uma infra
        ' adicional e as informações de RDLX são binárias (no RDL ainda é possível
        ' gurdar como strings).
        MyBase.Dock = DockStyle.None

        ' Reatribui as propriedades para gerar efeitos colaterais
        Me.MousePointer = Me.MousePointer
        ' The MousePointer and MouseIcon setters each pass both the pointer and the icon to
        ' SetMouseCursor, so the cursor pair is applied once by each of these two lines.
        Me.MouseIcon = Me.MouseIcon
        Me.ToolTipText = Me.ToolTipText

        ' Reatribui a propriedade DragMode para gerar o código ligado
        ' ao drag & drop automático
        VB6Utils.SetDragMode(Me, Me.DragMode, DragModeConstants.vbManual, AddressOf Me.Control_MouseMoveDD)
    End Sub


    ''' <summary>
    ''' Omitted arguments arrive as Single.MinValue, which is replaced by the current Top, Width or
    ''' Height in VB6 units, so Move(100) changes only Left, and Move(100, , 500) keeps the current
    ''' top and height. An explicit Single.MinValue is treated the same as an omitted one.
    ''' </summary>
    Public Sub Move(ByVal left As Single,
           Optional ByVal top As Single = Single.MinValue,
           Optional ByVal width As Single = Single.MinValue,
           Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        If top = Single.MinValue Then
            top = Me.Top
        End If
        If width = Single.MinValue Then
            width = Me.Width
        End If
        If height = Single.MinValue Then
            height = Me.Height
        End If

        ' The third argument is True for the extents and False for the origin, the same pairing
        ' the Left, Top, Width and Height properties use, and all four values are applied to
        ' InnerControl in a single SetBounds call.
        Dim x As Integer = VB6Utils.ToPixelX(Me, left, False)
        Dim y As Integer = VB6Utils.ToPixelY(Me, top, False, False)
        Dim cx As Integer = VB6Utils.ToPixelX(Me, width, True)
        Dim cy As Integer = VB6Utils.ToPixelY(Me, height, True, False)

        ' No VB6 o método Move não se preocupa em verificar se determinado controle
        ' tem dimensões fixas e, portanto, não pode ser redimensionado; no caso da migração
        ' as controles podem ser redimensionados horizontal e verticalmente.
        Me.InnerControl.SetBounds(x, y, cx, cy)
    End Sub


    ''' <summary>
    ''' Focus goes to InnerControl, because the wrapper itself is invisible after EndInit.
    ''' </summary>
    Public Sub SetFocus()
        Me.InnerControl.Focus()
    End Sub

    ''' <summary>
    ''' Returns True from construction until EndInit runs, and False after that.
    ''' </summary>
    Protected Friend Function ObjectIsInitializing() As Boolean
        Return _objectIsInitializing
    End Function

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        ' Passes the wrapper's own Handle, while the hWnd property below reports InnerControl's
        ' handle.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' A position of 0 is used when the caller gives no argument.
    ''' </summary>
    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub


#Region "Propriedades VB6 - Padrão de objeto"

    ' Alerta os desenvolvedores para que eles não utilizem este campo, pois
    ' ele geralmente precisa ser substituído por equivalente; por exemplo,
    ' ao se usar o Size, deve-se usar o Width/Height
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <System.Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle."), VB6Annotation(WarningID:=VB6WarningID.Object)> _
    Public ReadOnly Property [Object]() As Object
        Get
            ' Returns the wrapper, not InnerControl.
            Return Me
        End Get
    End Property

#End Region

#Region "Propriedades VB6 - Modelo"

    ''' <summary>
    ''' Shadows means only callers that hold a reference typed as this class reach InnerControl; a
    ''' reference typed as plain Control still gets the base member. This applies to each Shadows
    ''' property below.
    ''' </summary>
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property BackColor() As Color
        Get
            Return InnerControl.BackColor
        End Get
        Set(ByVal value As Color)
            InnerControl.BackColor = value
        End Set
    End Property
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property CausesValidation() As Boolean
        Get
            Return InnerControl.CausesValidation
        End Get
        Set(ByVal value As Boolean)
            InnerControl.CausesValidation = value
        End Set
    End Property
    ''' <summary>
    ''' The setter moves both the wrapper and InnerControl, keeping them in the same container; the
    ''' getter resolves the container from the wrapper.
    ''' </summary>
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
            VB6Utils.ChangeContainer(InnerControl, value)
        End Set
    End Property
    ''' <summary>
    ''' The bitmap is only stored here and read back; nothing in this class draws it.
    ''' </summary>
    <Category("DragDrop")> _
    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(ByVal value As Bitmap)
            _DragIcon = value
        End Set
    End Property
    ''' <summary>
    ''' The setter never writes _dragMode itself; it passes the current value and the MouseMove
    ''' handler to SetDragMode, and nothing else in this class assigns the field.
    ''' </summary>
    <Category("DragDrop")> _
     <DefaultValue(0)> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Me.Control_MouseMoveDD)
        End Set
    End Property
    ''' <summary>
    ''' Reads as False while InnerControl is Nothing; values set during initialization are dropped,
    ''' and EndInit does not replay them.
    ''' </summary>
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Enabled() As Boolean
        Get
            If Me.InnerControl Is Nothing Then
                Return False
            End If
            Return InnerControl.Enabled
        End Get
        Set(ByVal value As Boolean)
            If Me.ObjectIsInitializing() Then
                Exit Property
            End If
            InnerControl.Enabled = value
        End Set
    End Property
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Font() As Font
        Get
            Return InnerControl.Font
        End Get
        Set(ByVal value As Font)
            InnerControl.Font = value
        End Set
    End Property
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ForeColor() As Color
        Get
            Return InnerControl.ForeColor
        End Get
        Set(ByVal value As Color)
            InnerControl.ForeColor = value
        End Set
    End Property
    ''' <summary>
    ''' Reports InnerControl's height converted from pixels, never the wrapper's own 2x2 size.
    ''' </summary>
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height() As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.FromPixelY(Me, InnerControl.Height, True, False)
        End Get
        Set(ByVal value As Single)
            InnerControl.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property
    ''' <summary>
    ''' Stored only; ShowWhatsThis passes it to the help call.
    ''' </summary>
    <Category("Help")> _
     <DefaultValue(0)> _
     <Localizable(True)> _
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal value As Integer)
            _HelpContextID = value
        End Set
    End Property
    ''' <summary>
    ''' This is InnerControl's handle as returned by VB6Utils, not the handle of the hidden wrapper.
    ''' </summary>
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(InnerControl)
        End Get
    End Property
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property
    ''' <summary>
    ''' Left and Top read InnerControl's position, so they stay meaningful even though EndInit moved
    ''' the wrapper.
    ''' </summary>
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.FromPixelX(Me, InnerControl.Left, False)
        End Get
        Set(ByVal value As Single)
            InnerControl.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property
    ''' <summary>
    ''' The value is stored before the initialization check, so EndInit can reapply it. After that,
    ''' each change passes the current pointer together with the new icon to SetMouseCursor.
    ''' </summary>
    <Browsable(False)> _
    <DefaultValue(GetType(Icon), Nothing)> _
     <VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Property MouseIcon() As Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As Icon)
            _mouseIcon = value
            If Me.ObjectIsInitializing() Then
                Exit Property
            End If
            VB6Utils.SetMouseCursor(InnerControl, _mousePointer, value)
        End Set
    End Property
    ''' <summary>
    ''' Like MouseIcon, this is stored first and applied only after initialization, always as a pair
    ''' with the current icon.
    ''' </summary>
    <Browsable(False)> _
     <DefaultValue(0)> _
    Public Property MousePointer() As Integer
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As Integer)
            _mousePointer = value
            If Me.ObjectIsInitializing() Then
                Exit Property
            End If
            VB6Utils.SetMouseCursor(InnerControl, value, _mouseIcon)
        End Set
    End Property
    ''' <summary>
    ''' Unlike most properties here, Name stays on the wrapper (MyBase) rather than on InnerControl;
    ''' it is redeclared only to implement IVB6Component.Name.
    ''' </summary>
    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing while InnerControl is unassigned; otherwise VB6Utils resolves the parent
    ''' from the wrapper.
    ''' </summary>
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            If Me.InnerControl Is Nothing Then
                Return Nothing
            End If
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property TabIndex() As Integer
        Get
            Return InnerControl.TabIndex
        End Get
        Set(ByVal value As Integer)
            InnerControl.TabIndex = value
        End Set
    End Property
    <Browsable(False)> _
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property TabStop() As Boolean
        Get
            Return InnerControl.TabStop
        End Get
        Set(ByVal value As Boolean)
            InnerControl.TabStop = value
        End Set
    End Property
    ''' <summary>
    ''' Tag is kept on InnerControl, so the wrapper's own base Tag is not used through this
    ''' property.
    ''' </summary>
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Tag() As Object
        Get
            Return InnerControl.Tag
        End Get
        Set(ByVal value As Object)
            InnerControl.Tag = value
        End Set
    End Property
    ''' <summary>
    ''' During initialization both the getter and the setter touch only _toolTipText; afterwards
    ''' both go through VB6Utils on InnerControl.
    ''' </summary>
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            If Me.ObjectIsInitializing() Then
                Return _toolTipText
            End If
            Return VB6Utils.GetTooltip(InnerControl)
        End Get
        Set(ByVal value As String)
            If Me.ObjectIsInitializing() Then
                _toolTipText = value
                Exit Property
            End If
            VB6Utils.SetTooltip(InnerControl, value)
        End Set
    End Property
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.FromPixelY(Me, InnerControl.Top, False, False)
        End Get
        Set(ByVal value As Single)
            InnerControl.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property
    ''' <summary>
    ''' EndInit forces the wrapper's own MyBase.Visible to False, so this property controls
    ''' InnerControl instead; setting it during initialization has no effect.
    ''' </summary>
    <Browsable(False)> _
     <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Visible() As Boolean
        Get
            If InnerControl Is Nothing Then
                Return False
            End If
            Return InnerControl.Visible
        End Get
        Set(ByVal value As Boolean)
            If Me.ObjectIsInitializing() Then
                Exit Property
            End If
            InnerControl.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Stored only; ShowWhatsThis passes it on together with HelpContextID.
    ''' </summary>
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
    ''' <summary>
    ''' Uses the True extent flag, matching Height, and reports InnerControl's width rather than the
    ''' wrapper's.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.FromPixelX(Me, InnerControl.Width, True)
        End Get
        Set(ByVal value As Single)
            InnerControl.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

#End Region

End Class
