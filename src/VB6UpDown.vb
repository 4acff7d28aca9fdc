' Gives a Windows Forms spin control the behaviour of a classic UpDown control: it keeps an
' integer Value inside a Min/Max range and steps it by Increment. Holding one of four arrow
' picture boxes starts tmrIncrement, whose ticks call IncrementValue or DecrementValue until the
' left button is released. When a buddy control and property are set, EnsurePropertiesSet resolves
' that property by reflection and moves this control beside the buddy, and with SyncBuddy on,
' Value is read from and written to the buddy. The real-range fields from SetRealValues are shared
' by the stepping code and the Value checks, so each change to Min, Max or Increment recomputes
' them. Until EndInit runs, buddy resolution is skipped and Value is stored without range checks
' or events.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Imports VBLibrary.Events
Imports Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic

''' <summary>
''' The VB6Object attribute ties this class to MSComCtl2.UpDown with Value as its default member;
''' the members listed in IgnoreMembers are not mapped.
''' </summary>
<ToolboxBitmap(GetType(System.Windows.Forms.DomainUpDown)), _
DefaultEvent("Change"), _
VB6Object("MSComCtl2.UpDown", DefaultMember:="Value", IgnoreMembers:="Appearance|BorderStyle|BuddyDispid|BuddyIndex|BuddyProperty|Negotiate|Orig.+")> _
Public Class VB6UpDown
    Inherits UserControl
    Implements IVB6Control, ISupportInitialize, IClassicDragDrop

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Both split containers fill the whole control, so the Orientation setter chooses the
        ' layout only by switching which one is visible.
        Me.splitHorizontal.Dock = DockStyle.Fill
        Me.splitVertical.Dock = DockStyle.Fill
    End Sub

#Region "Object initialization"
    ''' <summary>
    ''' Starts as True, so every setter that checks this flag skips validation, buddy lookup and
    ''' events until EndInit clears it.
    ''' </summary>
    Protected ObjectIsInitializing As Boolean = True

    ''' <summary>
    ''' Does nothing because the flag already starts out True; EndInit does the work.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

#End Region

#Region "Default property setup"

    ''' <summary>
    ''' Repeat timing for a held arrow, in milliseconds: the first tick comes after 10, the next
    ''' after 300, and every later tick after 150, so a press steps once at once and then
    ''' auto-repeats after a pause.
    ''' </summary>
    Private Const FIRSTDELAY As Integer = 10
    Private Const SECONDDELAY As Integer = 300
    Private Const THIRDDELAY As Integer = 150

    Private _alignment As MSComCtl2.AlignmentConstants = MSComCtl2.AlignmentConstants.cc2AlignmentRight
    Private _buddyCtrl As Control
    Private _buddyProp As System.Reflection.PropertyInfo
    Private _buddyProperty As String = ""
    Private _dragMode As VBRUN.DragModeConstants
    Private _increment As Integer = 1
    Private _isIncrementing As Boolean
    Private _max As Integer = 10
    Private _min As Integer
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _orientation As MSComCtl2.OrientationConstants
    Private _pictureDown As PictureBox
    ''' <summary>
    ''' Normalized range and step from SetRealValues, with _realMin never above _realMax. When Min
    ''' is greater than Max, the step is negated so that an increment still moves toward Max.
    ''' </summary>
    Private _realIncrement As Integer = 1
    Private _realMax As Integer = 10
    Private _realMin As Integer
    Private _value As Integer


    ''' <summary>
    ''' Attached and detached through SetDragMode, so classic automatic drag starts from mouse
    ''' movement only when DragMode asks for it.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Steps Value toward Min. With Wrap on and Value at Min it jumps to Max. Otherwise it
    ''' subtracts the real step, clamps to the real range, and snaps an in-range result by its
    ''' remainder. Example: Value 7, Increment 3 gives 4, remainder 1, result 3.
    ''' </summary>
    Private Sub DecrementValue()
        If Wrap AndAlso Me.Value = Me.Min Then
            Me.Value = Me.Max
        Else
            Dim newV As Integer = Me.Value - _realIncrement

            ' The step sign shows which end of the real range a decrement runs into: the low end
            ' for a normal range and the high end for a reversed one.
            If _realIncrement > 0 AndAlso newV <= _realMin Then
                newV = _realMin
            ElseIf _realIncrement < 0 AndAlso newV >= _realMax Then
                newV = _realMax
            Else
                ' A zero Increment is guarded here because Mod by zero would throw; a zero step
                ' leaves Value unchanged.
                Dim mod1 As Integer = If(Me.Increment = 0, 0, newV Mod Me.Increment)

                If mod1 <> 0 Then
                    If _realIncrement > 0 Then
                        newV -= mod1
                    Else
                        newV += mod1
                    End If
                End If
            End If

            Me.Value = newV
        End If
    End Sub

    ''' <summary>
    ''' Must come after the designer has set every property; only then can the buddy be resolved and
    ''' positioned.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        Me.ObjectIsInitializing = False
        Me.EnsurePropertiesSet()
    End Sub

    ''' <summary>
    ''' Resolves the buddy control and its synced property, then docks this control beside the
    ''' buddy. Alignment, BuddyControl and BuddyProperty call it again, and it rebuilds _buddyProp
    ''' from scratch each time.
    ''' </summary>
    Private Sub EnsurePropertiesSet()
        If VB6Utils.IsDesignMode Or Me.ObjectIsInitializing Then Return

        Me._buddyProp = Nothing
        Me._buddyCtrl = Me.BuddyControl_

        ' With no buddy, _buddyProp stays Nothing, so the Value getter and setter stop reading
        ' from and writing to any buddy.
        If Me._buddyCtrl Is Nothing Then Return

        ' An empty name or "_Default" selects the buddy's default property instead of a named one.
        If String.IsNullOrEmpty(Me.BuddyProperty) OrElse Functions.IsAnyOf(Me.BuddyProperty, "_Default") Then
            Me._buddyProp = VB6Utils.GetDefaultPropertyInfo(Me._buddyCtrl)
        Else
            Dim t As Type = Me._buddyCtrl.GetType()

            ' DeclaredOnly stops one GetProperty call from finding an ambiguous overload across
            ' the hierarchy. The loop checks each base type in turn instead and stops at the most
            ' derived match, never looking in Object itself.
            Do
                Me._buddyProp = t.GetProperty(Me.BuddyProperty, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.DeclaredOnly)
                t = t.BaseType
            Loop While Me._buddyProp Is Nothing AndAlso Not t Is GetType(Object)
        End If

        ' An unknown property name raises an error. BuddyProperty's setter catches it to roll back
        ' its value.
        If Me._buddyProp Is Nothing Then VB6Errors.InvalidPropertyValue(Nothing)

        'When there is a buddy control, u/d control adjusts its size to the synchronized control's size
        'VB6 is slightly different here from standard UpDown control: it also aligns the TOP property:
        ' http://msdn.microsoft.com/en-us/library/windows/desktop/bb773533(v=vs.85).aspx
        'only the BOTTOM edge is aligned in default case:
        ' http://msdn.microsoft.com/en-us/library/windows/desktop/bb775234(v=vs.85).aspx#1

        'Since VB6 unifies this process to Height and Width, I do the same:

        Try 'the order of these two statements is important
            ' Typed as Control so that Width gives the inherited pixel width, not this class's own
            ' Width property in VB6 units, which is what SetBounds needs.
            Dim me2 As Control = Me
            Me.Container = Me._buddyCtrl.Parent
            If Me.Alignment = MSComCtl2.AlignmentConstants.cc2AlignmentRight Then
                ' Right alignment puts this control against the buddy's right edge; it copies the
                ' buddy's Top and Height and keeps its own width.
                Me.SetBounds(Me._buddyCtrl.Right, Me._buddyCtrl.Top, me2.Width, Me._buddyCtrl.Height)
            Else
                ' Left alignment puts this control's right edge on the buddy's left edge.
                Me.SetBounds(Me._buddyCtrl.Left - me2.Width, Me._buddyCtrl.Top, me2.Width, Me._buddyCtrl.Height)
            End If
        Catch
            'cannot change the Container property - for example cross form container => nothing to worry about
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of DecrementValue: with Wrap on and Value at Max it jumps to Min. Otherwise it adds
    ''' the real step, clamps to the real range, and adjusts an in-range result by its remainder.
    ''' Example: Value 8, Increment 5, Max 10 gives 13, which is clamped to 10.
    ''' </summary>
    Private Sub IncrementValue()

        If Wrap AndAlso Me.Value = Me.Max Then
            Me.Value = Me.Min
        Else
            Dim newV As Integer = Me.Value + _realIncrement

            If _realIncrement > 0 AndAlso newV >= _realMax Then
                newV = _realMax
            ElseIf _realIncrement < 0 AndAlso newV <= _realMin Then
                newV = _realMin
            Else
                Dim mod1 As Integer = If(Me.Increment = 0, 0, newV Mod Me.Increment)
                If mod1 <> 0 Then
                    If _realIncrement > 0 Then
                        newV += mod1
                    Else
                        newV -= mod1
                    End If
                End If
            End If

            Me.Value = newV
        End If
    End Sub
#End Region

#Region "Render"


    ''' <summary>
    ''' Turns a mouse event on one of the arrow pictures into a VB6-style mouse event raised by this
    ''' control. Events from a disposed or detached picture are dropped.
    ''' </summary>
    Public Sub DispatchMouseEvent(ByVal sender As Object, ByVal e As MouseEventArgs, ByVal eventName As String)
        Dim ctrl As Control = DirectCast(sender, Control)
        If ctrl.IsDisposed OrElse ctrl.Parent Is Nothing Then Return

        ' MouseButtons.Left, Right and Middle are &H100000, &H200000 and &H400000, so dividing
        ' gives the VB6 button values 1, 2 and 4.
        Dim modifier As Short = CShort(CInt(e.Button) / &H100000)
        ' Keys.Shift, Control and Alt are &H10000, &H20000 and &H40000, so dividing gives the VB6
        ' shift mask 1, 2 and 4.
        Dim shiftState As Short = CShort(CInt(ModifierKeys) / &H10000)
        ' The event position is relative to the picture box, so the picture's parent offset is
        ' added before converting from pixels to VB6 units.
        Dim x As Single = VB6Utils.FromPixelX(Me, e.X + ctrl.Parent.Left, False)
        Dim y As Single = VB6Utils.FromPixelY(Me, e.Y + ctrl.Parent.Top, False, False)
        VB6Utils.DispatchEvent(Me, eventName, modifier, shiftState, x, y)
    End Sub


#End Region

#Region "Public methods"

    ''' <summary>
    ''' Classic drag-and-drop, with the VB6 DragConstants value passed on as an integer.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, CInt(action))
    End Sub


    ''' <summary>
    ''' Omitted arguments arrive as Single.MinValue and are handed unchanged to VB6Utils.Move.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub


    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub


    '       An event raised when the UserControl enters a new DragState.
    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ' Drag enter, over and leave all go through ProcessDragOver, differing only in the VB6
        ' state constant.
        Me.ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    '!--------------------------------------------------------------------------------
    '       An event raised when the UserControl leaves a new DragState.
    '!--------------------------------------------------------------------------------
    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' Leave carries no drag data, so a fresh DragEventArgs is built for the VB6 DragOver
        ' handlers.
        Me.ProcessDragOver(VB6Utils.CreateDragEventArgs, VBRUN.DragOverConstants.vbLeave)
    End Sub

    '!--------------------------------------------------------------------------------
    '       An event raised when the UserControl is over a new DragState.
    '!--------------------------------------------------------------------------------
    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        Me.ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub


    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        ' Focus is tracked through Enter and Leave, so a VB6 GotFocus is raised when focus moves
        ' into this control or into any of its arrow pictures.
        Me.OnGotFocus(e)

        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The framework's help handling runs only when VB6 help display returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        Me.OnLostFocus(e)

        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' The base handlers run first; then the VB6 Validate event gets the same CancelEventArgs,
        ' so a VB6 handler can cancel leaving the control.
        VB6Utils.DispatchValidate(Me, e)
    End Sub


    ''' <summary>
    ''' Conversions to and from VB6Variant let the control be passed where VB6 code expects a
    ''' Variant.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6UpDown) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6UpDown
        Return VB6Variant.ConvertToType(Of VB6UpDown)(var)
    End Operator

#End Region

#Region "Events"
    ''' <summary>
    ''' Clicks raise only the VB6 DownClick and UpClick events; the value itself is changed by the
    ''' timer that MouseDown starts.
    ''' </summary>
    Private Sub picDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picDown.Click, picLeft.Click
        VB6EventDispatcher.Raise(Me, "DownClick")
    End Sub


    Private Sub picUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picUp.Click, picRight.Click
        VB6EventDispatcher.Raise(Me, "UpClick")
    End Sub

    Private Sub picUp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picUp.MouseDown, picRight.MouseDown, picLeft.MouseDown, picDown.MouseDown
        ' The pressed picture is kept so each timer tick can test whether the cursor is still over
        ' it and set its border.
        Me._pictureDown = DirectCast(sender, PictureBox)
        Me._pictureDown.BorderStyle = BorderStyle.Fixed3D

        ' Up and Right increment and Down and Left decrement, which covers both orientations with
        ' one handler.
        Me._isIncrementing = (sender Is Me.picUp) OrElse (sender Is Me.picRight)

        ' The short first delay makes a press step almost at once; tmrIncrement_Tick then
        ' lengthens the interval.
        Me.tmrIncrement.Interval = FIRSTDELAY
        Me.tmrIncrement.Enabled = True

        DispatchMouseEvent(sender, e, "MouseDown")
    End Sub

    Private Sub picUp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picUp.MouseMove, picRight.MouseMove, picLeft.MouseMove, picDown.MouseMove
        DispatchMouseEvent(sender, e, "MouseMove")
    End Sub

    Private Sub picUp_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picUp.MouseUp, picRight.MouseUp, picLeft.MouseUp, picDown.MouseUp
        DispatchMouseEvent(sender, e, "MouseUp")
    End Sub

#End Region


    ''' <summary>
    ''' Drag-drop and drag-over both feed the VB6 OLE event dispatch with this control as the
    ''' source.
    ''' </summary>
    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Public Sub SetFocus()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Called after every change to Min, Max or Increment. It orders the range so that _realMin is
    ''' not above _realMax and sets the step's sign. Example: Min 10, Max 0, Increment 2 gives
    ''' _realMin 0, _realMax 10, step -2. Value is then pulled into the new range.
    ''' </summary>
    Private Sub SetRealValues()
        If Me.Min <= Me.Max Then
            _realIncrement = Me.Increment
            _realMin = Me.Min
            _realMax = Me.Max
        Else
            _realIncrement = -Me.Increment
            _realMin = Me.Max
            _realMax = Me.Min
        End If

        ' Assigning through Value means that, after initialization, the clamp also syncs the buddy
        ' and raises Change.
        If Me.Value < _realMin Then
            Me.Value = _realMin
        ElseIf Me.Value > _realMax Then
            Me.Value = _realMax
        End If

    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub


    ''' <summary>
    ''' Runs for as long as the left button stays down after a press on an arrow.
    ''' </summary>
    Private Sub tmrIncrement_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrIncrement.Tick
        ' Releasing the button stops the timer, restores the flat border and forgets the pressed
        ' picture, which ends the repeat.
        If Not APIWrappers.GetMouseLeftKeyState Then    'VB6 used GetAsyncKeyState function, which also accounts for keyboard state
            Me.tmrIncrement.Enabled = False
            Me._pictureDown.BorderStyle = BorderStyle.FixedSingle
            Me._pictureDown = Nothing
            Return
        End If

        Dim p As Point = Me._pictureDown.PointToClient(System.Windows.Forms.Cursor.Position)
        ' When the cursor is dragged off the pressed picture, it shows raised and no step happens,
        ' but the timer keeps running so that moving back resumes stepping.
        If p.X < 0 OrElse p.X > Me._pictureDown.Width OrElse p.Y < 0 OrElse p.Y > Me._pictureDown.Height Then
            If Me._pictureDown.BorderStyle <> BorderStyle.FixedSingle Then Me._pictureDown.BorderStyle = BorderStyle.FixedSingle
        Else
            If Me._pictureDown.BorderStyle <> BorderStyle.Fixed3D Then Me._pictureDown.BorderStyle = BorderStyle.Fixed3D
            If Me._isIncrementing Then IncrementValue() Else DecrementValue()
        End If

        ' 10 moves to 300 and 300 moves to 150; 150 matches neither, so it stays for the rest of
        ' the press.
        If Me.tmrIncrement.Interval = FIRSTDELAY Then
            Me.tmrIncrement.Interval = SECONDDELAY
        ElseIf Me.tmrIncrement.Interval = SECONDDELAY Then
            Me.tmrIncrement.Interval = THIRDDELAY
        End If
    End Sub


    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

    <Category("Appearance"), DefaultValue(1), Localizable(True)> _
    Public Property Alignment() As MSComCtl2.AlignmentConstants
        Get
            Return Me._alignment
        End Get
        Set(ByVal value As MSComCtl2.AlignmentConstants)
            ' Repositioning happens only on a real change, to avoid needless layout work.
            If Me._alignment <> value Then
                Me._alignment = value
                EnsurePropertiesSet()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepting False lets loaded settings pass through; only True raises the unsupported-member
    ''' error.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("A propriedade AutoBuddy não é suportada e sempre retorna False. You must manually set the buddy control at design time. Atribuir True dispara uma exceção.")> _
    <VB6Annotation(WarningID:=VB6WarningID.UpDown_AutoBuddy)> Public Property AutoBuddy() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                VB6Errors.UnsupportedMember("A propriedade AutoBuddy não é suportada e sempre retorna False. You must manually set the buddy control at design time. Atribuir True dispara uma exceção.")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes the buddy as a name for VB6 code while storing the Control itself in BuddyControl_.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property BuddyControl() As Object 'Object (Control<--string)
        Get
            ' No buddy is reported as an empty string, not Nothing, as VB6 reports it.
            If Me.BuddyControl_ Is Nothing Then Return ""
            If TypeOf Me.BuddyControl_ Is IVB6Control Then Return VB6Utils.GetVB6ControlName(CType(Me.BuddyControl_, IVB6Control).Name)
            Return Me.BuddyControl_.Name
        End Get
        Set(ByVal value As Object) 'Object (Control<--string)
            Dim ctrl As Control = TryCast(value, Control)

            ' During initialization the assignment is ignored, because the designer sets
            ' BuddyControl_ directly.
            If Not Me.ObjectIsInitializing Then
                If TypeOf value Is String Then
                    ' A string is looked up by name on the parent form. An empty name gives
                    ' Nothing and clears the buddy; an unknown non-empty name raises an error.
                    ctrl = VB6Utils.GetControlFromName(TryCast(Me.Parent, Form), VB6Support.FixNullString0(value))
                    If ctrl Is Nothing AndAlso VB6Support.FixNullString0(value) <> "" Then VB6Errors.InvalidPropertyValue(Nothing)
                ElseIf Not TypeOf value Is Control Then
                    VB6Errors.InvalidPropertyValue(Nothing)
                End If

                Me.BuddyControl_ = ctrl

                EnsurePropertiesSet()

                ' Clearing the buddy also clears its property binding and turns syncing off, so
                ' Value stops touching the old control.
                If Me.BuddyControl_ Is Nothing Then
                    Me._buddyProperty = ""
                    Me._buddyProp = Nothing
                    Me.SyncBuddy = False
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' The designer-serialized store behind BuddyControl; EnsurePropertiesSet copies it into
    ''' _buddyCtrl.
    ''' </summary>
    <DefaultValue(GetType(Control), Nothing), Category("Behavior"), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property BuddyControl_() As Control
    <Category("Behavior"), DefaultValue("")> _
    Public Property BuddyProperty() As String
        Get
            Return Me._buddyProperty
        End Get
        Set(ByVal value As String)
            ' Outside initialization, a property name needs a buddy, and a buddy needs a non-empty
            ' property name.
            If Not Me.ObjectIsInitializing Then
                If Not String.IsNullOrEmpty(value) AndAlso Me.BuddyControl_ Is Nothing Then
                    Err.Raise(35754, , "BuddyControl property must be set first")
                ElseIf String.IsNullOrEmpty(value) AndAlso Not Me.BuddyControl_ Is Nothing Then
                    VB6Errors.InvalidPropertyValue(Nothing)
                End If
            End If

            If Me._buddyProperty = value Then Exit Property

            Dim oldValue As String = Me._buddyProperty

            ' Setting a name turns SyncBuddy on. If resolving the name fails, the old name and
            ' SyncBuddy False are restored and the error is rethrown. During initialization
            ' resolution is skipped, so SyncBuddy simply becomes True.
            Try
                Me._buddyProperty = value
                EnsurePropertiesSet()
                Me.SyncBuddy = True
            Catch
                Me._buddyProperty = oldValue
                Me.SyncBuddy = False
                Throw
            End Try
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Category("DragDrop"), DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
    <Category("DragDrop"), DefaultValue(0)> _
     Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return Me._dragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' SetDragMode gets the current mode and the mouse-move handler so that it can wire or
            ' unwire automatic drag.
            VB6Utils.SetDragMode(Me, value, Me._dragMode, AddressOf Me.Control_MouseMoveDD)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Height() As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetHeight(Me, Value)
        End Set
    End Property

    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Category("Behavior"), DefaultValue(1), Localizable(True)> _
    Public Property Increment() As Integer
        Get
            Return Me._increment
        End Get
        Set(ByVal value As Integer)
            ' Negative steps are rejected, but zero is allowed and makes the arrows do nothing.
            If value < 0 Then
                VB6Errors.InvalidPropertyValue(Nothing)
            Else
                Me._increment = value
                SetRealValues()
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetLeft(Me, Value)
        End Set
    End Property

    <Category("Behavior"), DefaultValue(10), Localizable(True)> _
    Public Property Max() As Integer
        Get
            Return Me._max
        End Get
        Set(ByVal value As Integer)
            ' Setting Max below Min is allowed; SetRealValues turns that into a reversed range.
            Me._max = value
            SetRealValues()
        End Set
    End Property

    <Category("Behavior"), DefaultValue(0), Localizable(True)> _
    Public Property Min() As Integer
        Get
            Return Me._min
        End Get
        Set(ByVal value As Integer)
            Me._min = value
            SetRealValues()
        End Set
    End Property

    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.[Object]), Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle.")> _
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property

    <Category("Behavior"), DefaultValue(0), Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return Me._oleDropMode
        End Get
        Set(ByVal Value As VBRUN.OLEDropConstants)
            Me._oleDropMode = Value
            ' Any non-zero OLE drop mode turns on framework drop support.
            Me.AllowDrop = CInt(Value) <> 0
        End Set
    End Property

    <Category("Appearance"), DefaultValue(0), Localizable(True)> _
    Public Property Orientation() As MSComCtl2.OrientationConstants
        Get
            Return Me._orientation
        End Get
        Set(ByVal value As MSComCtl2.OrientationConstants)
            Me._orientation = value
            ' Horizontal shows the left/right picture pair; any other value shows the up/down
            ' pair.
            If value = MSComCtl2.OrientationConstants.cc2OrientationHorizontal Then
                Me.splitHorizontal.Visible = True
                Me.splitVertical.Visible = False
            Else
                Me.splitHorizontal.Visible = False
                Me.splitVertical.Visible = True
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    Public Event Change As VB6EventHandler
    Public Event DownClick As VB6EventHandler
    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Event GotFocus As VB6EventHandler

    Public Event LostFocus As VB6EventHandler

    Public Event MouseDown As VB6MouseEventHandler
    Public Event MouseMove As VB6MouseEventHandler
    Public Event MouseUp As VB6MouseEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event UpClick As VB6EventHandler
    Public Event Validate As VB6CancelEventHandler
#Region "Class specific members"
    ''' <summary>
    ''' Read by the Value getter and setter: only when True, with a resolved buddy property, does
    ''' Value use the buddy.
    ''' </summary>
    <Category("Behavior"), DefaultValue(False)> _
    Public Property SyncBuddy() As Boolean
    <Category("Misc"), DefaultValue(""), Localizable(True)> _
    Public Shadows Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            ' The tooltip is also set on the four pictures, because they cover the control's
            ' surface and would otherwise hide it.
            VB6Utils.SetTooltip(Me, value)

            VB6Utils.SetTooltip(Me.picDown, value)
            VB6Utils.SetTooltip(Me.picUp, value)
            VB6Utils.SetTooltip(Me.picLeft, value)
            VB6Utils.SetTooltip(Me.picRight, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetTop(Me, Value)
        End Set
    End Property

    <Category("Behavior"), DefaultValue(0), Localizable(True)> _
    Public Property Value() As Integer
        Get
            ' With syncing on, the buddy is the source of truth: its property is read on every
            ' access and clamped to the real range. Example: text "25" with range 0..10 gives 10.
            If Not VB6Utils.IsDesignMode AndAlso Me._buddyCtrl IsNot Nothing AndAlso Me._buddyProp IsNot Nothing AndAlso Me.SyncBuddy Then
                Dim v As Object
                Try
                    v = Me._buddyProp.GetValue(Me._buddyCtrl, Nothing)
                    ' An empty buddy reads as 0. Any other value CInt cannot convert falls to
                    ' _realMin.
                    If "".Equals(v) Then v = "0"
                    Me._value = Math.Min(Math.Max(CInt(v), _realMin), _realMax)
                Catch
                    Me._value = _realMin
                End Try
            End If

            Return Me._value
        End Get
        Set(ByVal value As Integer)
            Dim oldValue As Integer = Me._value

            ' The value is stored before the initialization check, so designer-loaded values are
            ' kept unchecked until loading ends.
            Me._value = value

            If Me.ObjectIsInitializing Then Return

            ' Out-of-range values restore the previous value before raising the error, so a failed
            ' assignment changes nothing.
            If value < Me._realMin OrElse value > Me._realMax Then
                Me._value = oldValue
                VB6Errors.InvalidPropertyValue(Nothing)
                Return
            End If

            If Not VB6Utils.IsDesignMode Then
                If Me._buddyCtrl IsNot Nothing AndAlso Me._buddyProp IsNot Nothing AndAlso Me.SyncBuddy Then
                    Try
                        ' The integer is converted to the buddy property's own type, for example
                        ' String for a text box. Conversion or assignment failures are ignored, so
                        ' Change is still raised.
                        Dim v As Object = Convert.ChangeType(value, Me._buddyProp.PropertyType)
                        Me._buddyProp.SetValue(Me._buddyCtrl, v, Nothing)
                    Catch
                    End Try
                End If
                VB6EventDispatcher.Raise(Me, "Change")
            End If
        End Set
    End Property


    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetWidth(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Read by IncrementValue and DecrementValue: at Max or Min they jump to the other end instead
    ''' of clamping.
    ''' </summary>
    <Category("Behavior"), DefaultValue(False), Localizable(True)> _
    Public Property Wrap() As Boolean
#End Region
End Class
