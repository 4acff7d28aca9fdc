' Scales a form's child controls in proportion to the form whenever it is resized, and can bound
' the form's size with minimum and maximum limits. EndInit converts the limits to the form's scale
' units, applies them, then calls Reset, which records each child's size, location and font along
' with the form's size. On each Resize of the parent, ContainerForm_Resize works out ratios
' against that record, lets BeforeResize handlers adjust each control's target, applies the
' result, then raises ResizeComplete. Controls added after the last Reset are not in the record
' and are not scaled.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports VBLibrary.ActiveResizer
Imports VBLibrary.Events

<VB6Object("ActiveResizer.SSResizer", IgnoreMembers:="DesignWidth|DesignHeight"), _
ToolboxItem(False)> _
Public Class VB6SSResizer
    Inherits VB6Control
    Implements ISupportInitialize

    ''' <summary>
    ''' Baseline per control from Reset. Scaling always starts from these original values, so
    ''' repeated resizes do not pile up rounding errors.
    ''' </summary>
    Private ReadOnly _controlInfos As New Dictionary(Of Control, ControlInfo)
    Private _enabled As Boolean = True
    ''' <summary>
    ''' Form size captured by Reset. Every ratio in ContainerForm_Resize divides by it.
    ''' </summary>
    Private _formSize As Size
    ''' <summary>
    ''' Limits kept in the form's scale units once EndInit has converted them from pixels.
    ''' SetParentFormSize turns them back into pixels.
    ''' </summary>
    Private _maxHeight, _maxWidth, _minHeight, _minWidth As Single

    Public Event BeforeResize As VB6BeforeResizeEventHandler
    Public Event ResizeComplete As VB6EventHandler

    Public Sub New()
        MyBase.New()

        ' Tornar o controle facilmente visualizável em designtime.
        Visible = VB6Utils.IsDesignMode
        BackColor = Drawing.Color.DarkBlue
        Size = New Size(16, 16)
    End Sub

    <Obsolete("Método não suportado. Sua chamada dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedMethod)> _
    Public Sub AboutBox()
        VB6Errors.UnsupportedMember(Me, "AboutBox")
    End Sub

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        ' Do nothing.
    End Sub

    Public Sub CenterParent()
        ' CenterParent moves the resizer's container, not the resizer itself.
        Dim parentControl As Control = TryCast(Container, Control)
        If parentControl Is Nothing Then
            Exit Sub
        End If

        Dim parentBounds As Rectangle

        ' A top-level form is centred on the primary screen, and a nested container within its
        ' parent's bounds. Example: bounds 1920 wide, form 800 wide gives X = (1920 - 800) \ 2 =
        ' 560.
        If TypeOf parentControl Is System.Windows.Forms.Form AndAlso parentControl.Parent Is Nothing Then
            parentBounds = Screen.PrimaryScreen.Bounds
        ElseIf parentControl.Parent Is Nothing Then
            Exit Sub
        Else
            parentBounds = parentControl.Parent.Bounds
        End If

        parentControl.Location = New Point((parentBounds.Width - parentControl.Size.Width) \ 2, (parentBounds.Height - parentControl.Size.Height) \ 2)
    End Sub

    ''' <summary>
    ''' Zero is always accepted. A nonzero value raises 31082 unless the container is a VB6Form, and
    ''' a negative value on a form raises an invalid-value error. With no container yet, nothing is
    ''' checked.
    ''' </summary>
    Private Sub CheckSizeValue(ByVal value As Single)
        If Container IsNot Nothing Then
            If (value <> 0) AndAlso Not (TypeOf Container Is VB6Form) Then
                Err.Raise(31082, , "This property can only be set for a resizer control that is placed directly on a form.")
            ElseIf value < 0 Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
        End If
    End Sub

    Private Sub ContainerForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles ContainerForm.Resize
        ' When disabled, the handler stays hooked but changes nothing.
        If Not Enabled Then
            Exit Sub
        End If

        ' Example: baseline 400x300 resized to 600x360 gives widthRatio 1.5 and heightRatio 1.2. A
        ' control at X 20 with width 100 moves to X 30 with width 150. Fonts use the smaller ratio
        ' (1.2) so text still fits the shorter dimension.
        Dim widthRatio As Double = CDbl(ContainerForm.Width) / _formSize.Width
        Dim heightRatio As Double = CDbl(ContainerForm.Height) / _formSize.Height
        Dim fontRatio As Double = Math.Min(widthRatio, heightRatio)

        For Each controlInfo As ControlInfo In _controlInfos.Values
            Dim ctrl As Control = controlInfo.Control

            ' With ssSiblings, only controls whose direct parent is the resizer's
            ' container are scaled.
            If ResizeStyle = Constants_ResizeStyle.ssSiblings AndAlso ctrl.Parent IsNot ContainerControl Then
                Continue For
            End If

            ' Ignora o próprio SSResizer (ou outros).
            If TypeOf ctrl Is VB6SSResizer Then
                Continue For
            End If

            ' Controls whose container interface cannot be found are left untouched. Pixel values
            ' are converted into the container's units so BeforeResize handlers work in those
            ' units.
            Dim x As IVB6ControlContainer = VB6Utils.GetIVB6ControlContainer(ctrl)
            If x Is Nothing Then
                Continue For
            End If

            ' CInt rounds the scaled pixel value, and .5 goes to the even integer.
            Dim newLeft As Single = x.FromPixelsX(CInt(controlInfo.Location.X * widthRatio), False)
            Dim newTop As Single = x.FromPixelsY(CInt(controlInfo.Location.Y * heightRatio), False, False)
            Dim newWidth As Single = x.FromPixelsX(CInt(controlInfo.Size.Width * widthRatio), True)
            Dim newHeight As Single = x.FromPixelsY(CInt(controlInfo.Size.Height * heightRatio), True, False)

            Dim e2 As New VB6SSResizeOptions(newLeft, newTop, newWidth, newHeight, ResizeFonts)

            ' Handlers may edit the target values or clear ApplyNewPosition / ApplyNewSize. The
            ' conversion back to pixels happens after the event, so their edits take effect.
            VB6BeforeResizeEventDispatcher.Raise(Me, "BeforeResize", ctrl, e2)

            Dim pxLeft As Integer = x.ToPixelsX(e2.NewLeft, False)
            Dim pxTop As Integer = x.ToPixelsY(e2.NewTop, False, False)
            Dim pxWidth As Integer = x.ToPixelsX(e2.NewWidth, True)
            Dim pxHeight As Integer = x.ToPixelsY(e2.NewHeight, True, False)

            ' SetBounds moves and sizes in one call. If both flags are cleared the bounds stay as
            ' they are, but the font may still be scaled below.
            If e2.ApplyNewSize AndAlso e2.ApplyNewPosition Then
                ctrl.SetBounds(pxLeft, pxTop, pxWidth, pxHeight)
            ElseIf e2.ApplyNewPosition Then
                ctrl.Location = New Point(pxLeft, pxTop)
            ElseIf e2.ApplyNewSize Then
                ctrl.Size = New Size(pxWidth, pxHeight)
            End If

            If e2.ResizeFonts Then
                ' Scales the font from the baseline, not the current font, so it does not
                ' compound. Example: 10pt at ratio 1.2 gives 12pt, which is then clamped to
                ' MinFontSize..MaxFontSize (1..100 by default).
                Dim fontSize As Single = CSng(controlInfo.Font.Size * fontRatio)

                If fontSize < MinFontSize Then
                    fontSize = MinFontSize
                ElseIf fontSize > MaxFontSize Then
                    fontSize = MaxFontSize
                End If

                ' Family, style and unit come from the control's current font; only the size comes
                ' from the baseline.
                ctrl.Font = New Font(ctrl.Font.FontFamily, fontSize, ctrl.Font.Style, ctrl.Font.Unit)
            End If
        Next

        ' Raised once per resize after all controls, even when none were changed.
        VB6EventDispatcher.Raise(Me, "ResizeComplete")
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        ' Limits set while the form is initializing are treated as pixels and converted into the
        ' form's scale mode. SetParentFormSize then applies them as real form limits.
        Dim parentForm As VB6Form = TryCast(Container, VB6Form)
        If parentForm IsNot Nothing Then
            _minWidth = parentForm.ScaleX(_minWidth, VBRUN.ScaleModeConstants.vbPixels, parentForm.ScaleMode)
            _minHeight = parentForm.ScaleY(_minHeight, VBRUN.ScaleModeConstants.vbPixels, parentForm.ScaleMode)
            _maxWidth = parentForm.ScaleX(_maxWidth, VBRUN.ScaleModeConstants.vbPixels, parentForm.ScaleMode)
            _maxHeight = parentForm.ScaleY(_maxHeight, VBRUN.ScaleModeConstants.vbPixels, parentForm.ScaleMode)
            SetParentFormSize()
        End If
        ' Runs with or without a form container, so the baseline is always rebuilt after
        ' initialization.
        Reset()
    End Sub

    Public Sub Reset()
        If VB6Utils.IsDesignMode Then           ' VB6 garante que não iremos ser chamados desta forma.
            Exit Sub
        End If

        ' Clearing first lets Reset be called again without Dictionary.Add failing on controls
        ' that are already stored.
        _controlInfos.Clear()

        ' Assigning the WithEvents fields rehooks the Resize handler to the current parent.
        ContainerControl = TryCast(Container, Control)
        ContainerForm = TryCast(Parent, Control)

        ' If either reference is missing, no baseline is recorded and resizing scales nothing.
        If ContainerControl IsNot Nothing AndAlso ContainerForm IsNot Nothing Then
            _formSize = ContainerForm.Size

            For Each childControl As Control In VB6Utils.GetChildControls(ContainerForm)
                _controlInfos.Add(childControl, New ControlInfo(childControl))
            Next
        End If
    End Sub

    Private Sub SetParentFormSize()
        Dim ownerForm As VB6Form = TryCast(Container, VB6Form)
        If ownerForm IsNot Nothing Then
            ' A limit is set only when enabled and both dimensions are positive. Otherwise Size(0,
            ' 0) is used, which in Windows Forms means no limit. For example, setting only
            ' MaxWidth leaves the form without a maximum.
            If Enabled AndAlso (MaxWidth > 0) AndAlso (MaxHeight > 0) Then
                ownerForm.MaximumSize = New Size( _
                    CInt(ownerForm.ScaleX(MaxWidth, ownerForm.ScaleMode, VBRUN.ScaleModeConstants.vbPixels)), _
                    CInt(ownerForm.ScaleY(MaxHeight, ownerForm.ScaleMode, VBRUN.ScaleModeConstants.vbPixels)) _
                )
            Else
                ownerForm.MaximumSize = New Size(0, 0)
            End If

            If Enabled AndAlso (MinWidth > 0) AndAlso (MinHeight > 0) Then
                ownerForm.MinimumSize = New Size( _
                    CInt(ownerForm.ScaleX(MinWidth, ownerForm.ScaleMode, VBRUN.ScaleModeConstants.vbPixels)), _
                    CInt(ownerForm.ScaleY(MinHeight, ownerForm.ScaleMode, VBRUN.ScaleModeConstants.vbPixels)) _
                )
            Else
                ownerForm.MinimumSize = New Size(0, 0)
            End If
        End If
    End Sub

#Region "ControlInfo"

    ''' <summary>
    ''' Immutable snapshot of one control, taken when Reset runs.
    ''' </summary>
    Private Class ControlInfo
        Public ReadOnly Control As Control
        Public ReadOnly Font As Font
        Public ReadOnly Location As Point
        Public ReadOnly Size As Size

        Public Sub New(ByVal sourceControl As Control)
            Me.Control = sourceControl
            Me.Size = sourceControl.Size
            Me.Location = sourceControl.Location
            Me.Font = sourceControl.Font
        End Sub
    End Class

#End Region

#Region "Propriedades"

    <Category("Behavior"), _
    DefaultValue(True)> _
    Public Overloads Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            _enabled = value
            ' Turning the resizer on or off adds or removes the form size limits immediately.
            SetParentFormSize()
        End Set
    End Property

    <Category("Behavior"), _
    DefaultValue(100)> _
    Public Property MaxFontSize As Short = 100

    <Category("Behavior"), _
    DefaultValue(0)> _
    Public Property MaxHeight() As Single
        Get
            Return _maxHeight
        End Get
        Set(ByVal value As Single)
            ' The value is checked, stored in the form's current scale units, and the form limits
            ' are applied again.
            CheckSizeValue(value)

            _maxHeight = value
            SetParentFormSize()
        End Set
    End Property

    <Category("Behavior"), _
    DefaultValue(0)> _
    Public Property MaxWidth() As Single
        Get
            Return _maxWidth
        End Get
        Set(ByVal value As Single)
            CheckSizeValue(value)

            _maxWidth = value
            SetParentFormSize()
        End Set
    End Property

    <Category("Behavior"), _
    DefaultValue(1)> _
    Public Property MinFontSize As Short = 1

    <Category("Behavior"), _
    DefaultValue(0)> _
    Public Property MinHeight() As Single
        Get
            Return _minHeight
        End Get
        Set(ByVal value As Single)
            CheckSizeValue(value)

            _minHeight = value
            SetParentFormSize()
        End Set
    End Property

    <Category("Behavior"), _
    DefaultValue(0)> _
    Public Property MinWidth() As Single
        Get
            Return _minWidth
        End Get
        Set(ByVal value As Single)
            CheckSizeValue(value)

            _minWidth = value
            SetParentFormSize()
        End Set
    End Property

    <Category("Behavior"), _
    DefaultValue(True)> _
    Public Property ResizeFonts As Boolean = True

    <Category("Behavior"), _
    DefaultValue(Constants_ResizeStyle.ssAllChildren)> _
    Public Property ResizeStyle As Constants_ResizeStyle = Constants_ResizeStyle.ssAllChildren

    <Category("Misc"), _
    DefaultValue(CStr(Nothing)), _
    TypeConverter(GetType(StringConverter))> _
    Public Property TagVariant() As Object

#End Region

#Region "Compatibilidade"

#Region "Variant"

    ''' <summary>
    ''' Lets the resizer be passed where VB6 Variant values are expected, and be read back from
    ''' them.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6SSResizer) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6SSResizer)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6SSResizer
        Return VB6Variant.ConvertToType(Of VB6SSResizer)(var)
    End Operator

#End Region

#End Region

#Region "Eventos"

    ''' <summary>
    ''' The Resize event of this field drives ContainerForm_Resize. ContainerControl is the parent
    ''' that ssSiblings compares each control against.
    ''' </summary>
    Private WithEvents ContainerForm As Control
    Private WithEvents ContainerControl As Control

#End Region

End Class
