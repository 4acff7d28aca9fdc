' Wraps a Windows Forms control so it acts as a transition container, with a three-style border, a
' few stubs that reject unsupported members, and mouse events passed to a shared dispatcher. Child
' controls and forms are moved in and out by AddControl and RemoveControl, which both use
' CheckFormArgument to turn a control or a form handle into a Control. FreezeImage covers the
' client area with a PictureBox holding a screen capture and removes it again. Transition freezes
' the image, raises TransitionPrepare, and then unfreezes it, with a flag that makes FreezeImage
' read-only while the event runs.
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports VBLibrary.ActiveTransition

<ToolboxItem(False)> _
<VB6Object("ActiveTransition.SSTransition", DefaultMember:="Caption", DefaultPropertyValues:="BackColor=&H8000000F", IgnoreMembers:="AutoSize|MouseIcon|Picture*.|Locked", TranslateMembers:="AutoSize=AutoSize6")> _
<DefaultEvent("Click")> _
Public Class VB6SSTransition
    Inherits VB6Control

    Public Sub New()
        MyBase.New()
        ' Inset maps to the base Fixed3D border in the BorderStyle setter below.
        BorderStyle = Constants_BorderStyle.ssBorderStyleInset
    End Sub

#Region "Change Events"

    Public Event MouseDown As VBLibrary.Events.VB6MouseEventHandler
    Public Event MouseEnter As VB6ByValMouseEventHandler
    Public Event MouseExit As VB6ByValMouseEventHandler
    Public Event MouseMove As VBLibrary.Events.VB6MouseEventHandler
    Public Event MouseUp As VBLibrary.Events.VB6MouseEventHandler
    Public Event TransitionPrepare As VB6TransitionPrepareEventHandler

#End Region

#Region "Methods"

    <Obsolete("Método não suportado. Sua chamada dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedMethod)>
    Public Sub AboutBox()
        ' Always raises through the shared error helper, so calling this method never returns
        ' normally.
        Call VB6Errors.UnsupportedMember(Me, "AboutBox")
    End Sub

    ''' <summary>
    ''' Accepts either a Control or an Integer form handle, as resolved by CheckFormArgument.
    ''' </summary>
    Public Sub AddControl(ByVal control As Object)
        'Checks whether the argument is valid
        Dim c As Control = CheckFormArgument(control)
        ' A form must have TopLevel cleared before it can be added to another control's
        ' collection, because Windows Forms rejects adding a top-level control as a child.
        Dim f As Form = TryCast(c, Form)
        If f IsNot Nothing Then
            'It is a form, use the TopLevel property and add as a regular control
            f.TopLevel = False
            'Ok, add the argument form as a control
            MyBase.Controls.Add(f)
        Else
            'Not a form. Move it from its owner control to this and add it
            Dim cc As ContainerControl = TryCast(c.Parent, ContainerControl)
            ' Only controls whose parent is a ContainerControl can be moved, so an unparented
            ' control is rejected here before anything changes.
            If cc Is Nothing Then Throw New ArgumentException("Argument doesn't have a valid container")
            cc.Controls.Remove(c)
            MyBase.Controls.Add(c)
        End If
    End Sub

    Private Function CheckFormArgument(ByVal control As Object) As Control
        Dim control2add As Control
        If TypeOf control Is Control Then
            control2add = control
        Else
            ' An Integer is treated as a window handle and matched against each open form, so 1234
            ' returns the form whose Handle.ToInt32 equals 1234.
            If TypeOf control Is Integer Then
                Dim handle As Integer = control
                For Each f As Form In VB6Methods.Forms6
                    If f.Handle.ToInt32 = handle Then
                        control2add = f
                        Return control2add
                    End If
                Next
            End If
            ' Reached by any argument that is neither a Control nor an Integer matching an open
            ' form's handle.
            Throw New ArgumentException("Invalid argument type")
        End If
        Return control2add
    End Function

    Private Sub CoverControl()
        _pictureBox = New PictureBox
        _pictureBox.SizeMode = PictureBoxSizeMode.AutoSize
        ' The bitmap takes the client size and the resolution of this control's graphics, so the
        ' snapshot matches the area it will cover.
        Using g As Graphics = Me.CreateGraphics
            Dim r As Rectangle = Me.ClientRectangle
            _pictureBox.Image = New Bitmap(r.Width, r.Height, g)
        End Using
        Using g As Graphics = Graphics.FromImage(_pictureBox.Image)
            Dim targetLocation As New Point(Me.ClientRectangle.Left, Me.ClientRectangle.Top)
            Dim sourceLocation As New Point(0, 0)
            Dim blockSize As New Size(Me.ClientRectangle.Width, Me.ClientRectangle.Height)
            ' Copies the on-screen pixels of the client area, starting at its screen-space origin,
            ' into the bitmap at (0,0).
            g.CopyFromScreen(Me.PointToScreen(targetLocation), sourceLocation, blockSize)
        End Using
        Me.Controls.Add(_pictureBox)
        ' Bringing the picture box to the front makes the frozen image hide every other child
        ' control.
        _pictureBox.BringToFront()
    End Sub

    ''' <summary>
    ''' Non-Nothing exactly while the image is frozen, because FreezeImage reads its state from this
    ''' field.
    ''' </summary>
    Private _pictureBox As PictureBox

    ''' <summary>
    ''' Set only for the duration of Transition, and checked by the FreezeImage setter.
    ''' </summary>
    Private _transitionIsExecuting As Boolean


    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        ' The event name is recorded before the base handler runs, and then the same name is
        ' dispatched. MouseDown, MouseMove and MouseUp pass False to the dispatcher, while
        ' MouseEnter and MouseExit pass True.
        VB6Utils.IgnoreThisEvent = "MouseDown"
        MyBase.OnMouseDown(e)
        Call VB6SSCheck.DispatchMouseEvent(Me, "MouseDown", False)
    End Sub

    Protected Overrides Sub OnMouseEnter(eventargs As EventArgs)
        MyBase.OnMouseEnter(eventargs)
        Call VB6SSCheck.DispatchMouseEvent(Me, "MouseEnter", True)
    End Sub

    Protected Overrides Sub OnMouseLeave(eventargs As EventArgs)
        MyBase.OnMouseLeave(eventargs)
        ' The Windows Forms MouseLeave is surfaced under the name MouseExit to match the declared
        ' event.
        Call VB6SSCheck.DispatchMouseEvent(Me, "MouseExit", True)
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseMove"
        MyBase.OnMouseMove(e)
        Call VB6SSCheck.DispatchMouseEvent(Me, "MouseMove", False)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        VB6Utils.IgnoreThisEvent = "MouseUp"
        MyBase.OnMouseUp(e)
        Call VB6SSCheck.DispatchMouseEvent(Me, "MouseUp", False)
    End Sub

    Public Shared Widening Operator CType(obj As VB6SSTransition) As VB6Variant
        'This method will be used to convert object references
        Return VB6Variant.ConvertFromType(Of VB6SSTransition)(obj)
    End Operator

    Public Shared Widening Operator CType(var As VB6Variant) As VB6SSTransition
        'This method will be used to convert object references 
        Return VB6Variant.ConvertToType(Of VB6SSTransition)(var)
    End Operator

    Public Sub PlaySoundFile(ByVal soundFile As String)
        APIWrappers.PlayWaveFile(soundFile)
    End Sub

    Public Sub RemoveControl(ByVal control As Object)
        'Checks whether the argument is valid
        Dim c As Control = CheckFormArgument(control)
        Dim f As Form = TryCast(c, Form)
        If f IsNot Nothing Then
            'It is a form, remove it from its VB6 owner and use toplevel instead
            MyBase.Controls.Remove(f)
            ' Restoring TopLevel lets the removed form show as a separate window again.
            f.TopLevel = True
        Else
            ' Not a form. just remove it from here and add to its VB6 owner
            Dim cc As ContainerControl = TryCast(Container, ContainerControl)
            If cc Is Nothing Then Throw New ArgumentException("Argument doesn't have a valid container")
            MyBase.Controls.Remove(c)
            cc.Controls.Add(c)
        End If
    End Sub

    <Browsable(False),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    Obsolete("A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção."),
    VB6Annotation(WarningID:=VB6WarningID.ClipControls)>
    Public Shadows Property ClipControls As Boolean
        Get
            ' Reads always return False. Assigning False is accepted silently, and only True
            ' raises.
            Return False
        End Get
        Set(value As Boolean)
            If value Then
                Call VB6Errors.UnsupportedMember(Me, "A propriedade ClipControls não é suportada. Atribuir True dispara uma exceção.")
            End If
        End Set
    End Property

    Public Sub Transition(ByVal transitionType As Constants_TransitionType,
                          ByVal duration As Integer,
                          Optional ByVal tagVariant As Object = Nothing)
        ' The freeze must happen before the flag is set, because the FreezeImage setter raises
        ' error 31053 while _transitionIsExecuting is True.
        Me.FreezeImage = True
        _transitionIsExecuting = True
        Try
            Call VB6TransitionPrepareEventDispatcher.Raise(Me, "TransitionPrepare", transitionType, duration, tagVariant)
        Finally
            ' The flag is cleared before unfreezing for the same reason. The Finally block
            ' restores both even if a TransitionPrepare handler throws.
            _transitionIsExecuting = False
            Me.FreezeImage = False
        End Try
    End Sub

    Private Sub UncoverControl()
        ' The image is kept in a local first so the bitmap can still be disposed after the picture
        ' box has been released.
        Dim snapshot As Image = _pictureBox.Image
        Me.Controls.Remove(_pictureBox)
        Call Functions.DisposeClear(_pictureBox)
        If snapshot IsNot Nothing Then snapshot.Dispose()
    End Sub

#End Region

#Region "Properties"

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    [Browsable](False)>
    Public Shadows Property Align As VBRUN.AlignConstants
        Get
            Return VB6Utils.AlignGet(Me)
        End Get
        Set(value As VBRUN.AlignConstants)
            VB6Utils.AlignSet(Me, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    [Browsable](False),
    Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."),
    VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property AutoSize6 As Constants_AutoSize
        Set(value As Constants_AutoSize)
            Call VB6Errors.CheckSupportedValue(Me, value, Constants_AutoSize.ssAutoSizeNone, "AutoSize")
        End Set
        Get
            ' Only ssAutoSizeNone is supported. Any other value assigned through the setter fails
            ' in CheckSupportedValue.
            Return Constants_AutoSize.ssAutoSizeNone
        End Get
    End Property

    Public Shadows Property BorderStyle As Constants_BorderStyle
        Get
            ' Fixed3D always reads back as Inset, so assigning Raised and then reading the
            ' property returns ssBorderStyleInset.
            Select Case MyBase.BorderStyle
                Case System.Windows.Forms.BorderStyle.None
                    Return Constants_BorderStyle.ssBorderStyleNone
                Case System.Windows.Forms.BorderStyle.FixedSingle
                    Return Constants_BorderStyle.ssBorderStyleFixedSingle
                Case System.Windows.Forms.BorderStyle.Fixed3D
                    Return Constants_BorderStyle.ssBorderStyleInset
            End Select
        End Get
        Set(value As Constants_BorderStyle)
            Select Case value
                Case Constants_BorderStyle.ssBorderStyleNone
                    MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
                Case Constants_BorderStyle.ssBorderStyleFixedSingle
                    MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                ' Both Inset and Raised map to the single base Fixed3D style.
                Case Constants_BorderStyle.ssBorderStyleInset, Constants_BorderStyle.ssBorderStyleRaised
                    MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                Case Else
                    ' Any value outside the four known styles raises an invalid-property-value
                    ' error, and the border stays as it was.
                    Call VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
    [Browsable](False),
    Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."),
    VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)>
    Public Shadows Property DataBindings() As VB6DataBindings
        Set(value As VB6DataBindings)
            ' Only Nothing is accepted as a supported value, and reads always return Nothing.
            Call VB6Errors.CheckSupportedValue(Me, value, Nothing, "DataBindings")
        End Set
        Get
            Return Nothing
        End Get
    End Property

    Public Property FreezeImage As Boolean
        Set(value As Boolean)
            If _transitionIsExecuting Then
                Err.Raise(31053, , "The FreezeImage property is Read Only while a transition is in progress.")
                Exit Property
            End If
            ' Assigning the current value does nothing, which stops CoverControl from replacing an
            ' existing snapshot and stops UncoverControl from running with no picture box.
            If Me.FreezeImage <> value Then
                If value Then
                    CoverControl()
                Else
                    UncoverControl()
                End If
            End If
        End Set
        Get
            Return _pictureBox IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Holds a caller-supplied value for the control.
    ''' </summary>
    <Category("Misc"),
        DefaultValue(CType(Nothing, String)),
        TypeConverter(GetType(StringConverter))>
    Public Property TagVariant As Object

#End Region

End Class
