' Keeps the appearance state of a windowless control (border color, style and width, visibility,
' container) and paints it onto the control that hosts it instead of owning a window. Setters that
' change visible state call InvalidateContainer, which repaints the hosting .NET control now or
' later depending on ImmediateUpdate. The public Refresh borrows a Graphics from an
' IVB6ControlContainer and hands it to the overridable Refresh(Graphics), where subclasses do the
' actual drawing. ObjectIsInitializing stays True until EndInit runs, and until then the public
' Refresh draws nothing. ZOrder reorders the control inside the parent form's Components6 list.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

''' <summary>VB6 object implemented to facilitate porting of existing applications to .NET. Not recommended for new .NET applications.</summary>

<ToolboxItem(False)> _
Public Class VB6LightweightControl
    Inherits VB6Component
    Implements ISupportInitialize

    Private _ImmediateUpdate As Boolean
    ''' <summary>True while the control is being initialized.</summary>
    Protected ObjectIsInitializing As Boolean = True

#Region "Propriedades do Control"
    <Localizable(True), Category("Appearance")> _
    Public Property BorderColor() As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal Value As Color)
            ' Equals is compared first, so assigning the color the control already has triggers no
            ' repaint.
            If Not _borderColor.Equals(Value) Then
                _borderColor = Value
                InvalidateContainer()
            End If
        End Set
    End Property
    ''' <summary>
    ''' ResetBorderColor and ShouldSerializeBorderColor both compare against
    ''' SystemColors.WindowText, so a new default here must also be changed in both of them.
    ''' </summary>
    Private _borderColor As Color = SystemColors.WindowText

    ''' <summary>Reset the BorderColor property to its default value.</summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetBorderColor()
        Me.BorderColor = SystemColors.WindowText
    End Sub

    ''' <summary>Return true if BorderColor is different from its default value.</summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeBorderColor() As Boolean
        Return Not Me.BorderColor.Equals(SystemColors.WindowText)
    End Function

    <Localizable(True), Category("Appearance"), DefaultValue(VBRUN.BorderStyleConstants.vbBSSolid)> _
    Public Property BorderStyle() As VBRUN.BorderStyleConstants
        Get
            Return _borderStyle
        End Get
        Set(ByVal Value As VBRUN.BorderStyleConstants)
            If _borderStyle <> Value Then
                _borderStyle = Value
                InvalidateContainer()
            End If
        End Set
    End Property
    Private _borderStyle As VBRUN.BorderStyleConstants = VBRUN.BorderStyleConstants.vbBSSolid

    <Localizable(True), Category("Appearance"), DefaultValue(CShort(1))> _
    Public Property BorderWidth() As Short
        Get
            Return _borderWidth
        End Get
        Set(ByVal Value As Short)
            ' Widths of 0 or less go to VB6Errors.InvalidPropertyValue; 1, the default, is the
            ' smallest width this check accepts.
            If Value < 1 Then VB6Errors.InvalidPropertyValue(Nothing)

            If _borderWidth <> Value Then
                _borderWidth = Value
                InvalidateContainer()
            End If
        End Set
    End Property
    Private _borderWidth As Short = 1

    <Browsable(False)> _
    Public Property Container() As Object
        Get
            ' With no explicit container the parent form is reported; an explicit container passes
            ' through GetVB6Container, so a TabPage at run time is reported as its parent.
            If _container Is Nothing Then
                Return MyBase.ParentForm
            Else
                Return GetVB6Container(_container)
            End If
        End Get
        Set(ByVal Value As Object)
            If _container IsNot Value Then
                _container = Value

                If Not ParentForm Is Nothing Then ParentForm.LightweightControls = Nothing
                InvalidateContainer()
            End If
        End Set
    End Property
    Private _container As Object

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Obsolete("A propriedade DrawMode é parcialmente suportada e apenas funciona com o método Line."), VB6Annotation(WarningID:=VB6WarningID.DrawMode)> _
    Public Property DrawMode() As VBRUN.DrawModeConstants
        Get
            ' Always reports vbCopyPen; any other assigned value goes to UnsupportedMember and
            ' is not stored.
            Return VBRUN.DrawModeConstants.vbCopyPen
        End Get
        Set(ByVal Value As VBRUN.DrawModeConstants)
            If Value <> VBRUN.DrawModeConstants.vbCopyPen Then
                VB6Errors.UnsupportedMember(Me, "A propriedade DrawMode é parcialmente suportada e apenas funciona com o método Line.")
            End If
        End Set
    End Property

    <Category("Appearance"), DefaultValue(False)> _
    Public Property ImmediateUpdate() As Boolean
        Get
            Return _ImmediateUpdate
        End Get
        Set(ByVal Value As Boolean)
            _ImmediateUpdate = Value
        End Set
    End Property

    <Category("Appearance"), DefaultValue(True), Localizable(True)> _
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal Value As Boolean)
            If _visible <> Value Then
                _visible = Value
                InvalidateContainer()
            End If
        End Set
    End Property
    Private _visible As Boolean = True

#End Region

#Region "Methods"

#Region "BluePrint from CLass"
    ''' <summary>
    ''' A position of 0 (the default) moves the control to index 0 of Components6, and any other
    ''' value moves it to the end. For example, with [A, B, C], calling ZOrder on C with 0 gives [C,
    ''' A, B], and with 1 gives [A, B, C].
    ''' </summary>
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        'Remove the obj from the parent order
        If ParentForm.Components6.Contains(Me) Then ParentForm.Components6.Remove(Me)

        'add it back to in its new position
        If position <> 0 OrElse ParentForm.Components6.Count = 0 Then
            ' When the list is empty after the removal, Add and Insert(0) give the same one-item
            ' list.
            ParentForm.Components6.Add(Me)
        Else
            ParentForm.Components6.Insert(0, Me)
        End If

        InvalidateContainer()
    End Sub

#End Region

#End Region

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        'empty stub to avoid a compile error in .NET
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ' From here on the public Refresh is allowed to draw; before EndInit it returns without
        ' painting.
        Me.ObjectIsInitializing = False
    End Sub

    ''' <summary>VB6 container as a .NET control.</summary>
    Protected Friend Function GetNetContainer() As Control
        ' The explicit container is cast directly and skips the TabPage mapping in Container, so a
        ' control placed on a tab page gets the TabPage itself here. VB6Line.Refresh depends on
        ' this when it looks for the tab control. TryCast returns Nothing when the container is
        ' not a Control.
        If Me._container Is Nothing Then
            Return TryCast(Me.Container, Control)
        Else
            Return TryCast(Me._container, Control)
        End If
    End Function

    ''' <summary>Returns the VB6 native container.</summary>
    Protected Friend Function GetVB6Container(ByVal obj As Object) As Object
        Dim page As TabPage = TryCast(obj, TabPage)
        ' At run time a TabPage with a parent is reported as that parent. In design mode, or when
        ' the page has no parent, the object is returned unchanged.
        If page IsNot Nothing AndAlso page.Parent IsNot Nothing AndAlso Not VB6Utils.IsDesignMode Then
            Return page.Parent
        Else
            Return obj
        End If
    End Function

    ''' <summary>Request a repaint of the lightweight control, only applicable if ImmediateUpdate is turned on.</summary>
    Protected Sub InvalidateContainer()
        Dim netContainer As Control = Me.GetNetContainer
        If netContainer IsNot Nothing Then
            ' Control.Refresh repaints right away, while Invalidate only marks the area so it is
            ' painted on a later paint message.
            If Me.ImmediateUpdate Then
                netContainer.Refresh()
            Else
                netContainer.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>Force the control to redraw immediately.</summary>
    Public Sub Refresh()
        ' Nothing is drawn while initializing, in the designer, or when there is no parent form.
        ' The container must also implement IVB6ControlContainer, and the control must be visible.
        If Not ObjectIsInitializing AndAlso Not Me.DesignMode AndAlso Me.ParentForm IsNot Nothing Then
            Dim controlContainer As IVB6ControlContainer = TryCast(Me.Container, IVB6ControlContainer)
            If controlContainer IsNot Nothing AndAlso Visible Then
                ' Graphics are allocated from the container, used by the subclass's drawing, and
                ' then released back to that same container, in that order.
                Dim allocatedGraphics As Graphics = controlContainer.AllocateGraphics(Nothing)
                Refresh(allocatedGraphics)
                controlContainer.ReleaseGraphics(allocatedGraphics)
            End If
        End If
    End Sub

    ''' <summary>Override with the actual drawing operations when refreshing the control.</summary>
    Protected Friend Overridable Sub Refresh(ByVal gr As Graphics)
        'Do nothing
    End Sub

End Class
