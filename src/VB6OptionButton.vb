' Wraps a Windows Forms RadioButton so it can be driven through a classic option button model:
' Value, Caption, Style, Picture, help IDs and drag modes, with input, focus, validation and drag
' events re-raised through VB6EventDispatcher and the VB6Utils dispatch helpers. The button's look
' is never set directly by its setters. Style, the three pictures, BackColor, TextAlign,
' UseTextAlignment and Alignment store a field and call SetControlImage, which works out
' appearance, image, text alignment and back color again from the stored state. Enabled and parent
' changes call it too. Checking goes through OnCheckedChanged, which updates the tab stops of
' sibling buttons and raises Click only when a button becomes checked. ResetValue sets
' _ignoreClickEvents so it can change Checked without the Click or the redraw.
Imports VBLibrary.Events
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Value is declared as the default member and Click as the default event, so a bare reference to
''' the control in converted code goes to Value, and the designer opens on Click.
''' </summary>
<DefaultEvent("Click"), ToolboxItem(True), ToolboxBitmap(GetType(RadioButton)), VB6Object("VB.OptionButton", DefaultMember:="Value", DefaultPropertyValues:="TabStop=True,BackColor=&H8000000F,ForeColor=&H80000012")> Public Class VB6OptionButton
    Inherits RadioButton
    Implements IVB6Control, IClassicDragDrop

    ''' <summary>
    ''' None of these events is raised with RaiseEvent in this class; each handler override passes
    ''' the event name to VB6EventDispatcher.Raise or to a VB6Utils dispatch helper instead.
    ''' </summary>
    Public Event Click As VB6EventHandler
    Public Event DblClick As VB6EventHandler
    Public Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Event GotFocus As VB6EventHandler
    Public Event KeyDown As VB6KeyEventHandler
    Public Event KeyPress As VB6KeyPressEventHandler
    Public Event KeyUp As VB6KeyEventHandler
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
    Public Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' Shared across every instance in the process. When True, OnGotFocus checks an enabled button
    ''' as soon as it gets focus.
    ''' </summary>
    Public Shared Property AutoCheckOnFocus() As Boolean
        Get
            Return _AutoCheckOnFocus
        End Get
        Set(ByVal value As Boolean)
            _AutoCheckOnFocus = value
        End Set
    End Property

    <DefaultValue(GetType(Icon), Nothing), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(ByVal value As Bitmap)
            _DragIcon = value
        End Set
    End Property

    ''' <summary>
    ''' Stored only; OnHelpRequested and ShowWhatsThis pass it to VB6Utils together with
    ''' App6.HelpFile and WhatsThisHelpID.
    ''' </summary>
    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal value As Integer)
            _HelpContextID = value
        End Set
    End Property

    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Does nothing beyond the base constructor. Field initializers supply the transparent mask
    ''' color and MiddleLeft text alignment. _backColor stays at the default Color until the
    ''' BackColor setter runs.
    ''' </summary>
    Sub New()
        MyBase.New()

    End Sub

#End Region

    Private Shared _AutoCheckOnFocus As Boolean
    Private _DragIcon As Bitmap
    Private _HelpContextID As Integer
    Private _WhatsThisHelpID As Integer

    Private _backColor As Color
    Private _disabledPicture As Image
    Private _downPicture As Image
    Private _dragMode As VBRUN.DragModeConstants
    ''' <summary>
    ''' True only while ResetValue runs; OnCheckedChanged then skips SetControlImage and the Click
    ''' event, but EnsureTabStop still runs.
    ''' </summary>
    Private _ignoreClickEvents As Boolean
    ''' <summary>
    ''' Transparent_Color means no mask: SetMaskColor does nothing with it and
    ''' ShouldSerializeMaskColor leaves it out of designer code.
    ''' </summary>
    Private _maskColor As Color = VB6Utils.Transparent_Color
    Private _mouseIcon As Icon
    Private _mousePointer As VBRUN.MousePointerConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _picture As Image
    Private _style As VBRUN.ButtonConstants
    ''' <summary>
    ''' Only takes effect when _useTextAlignment is True; otherwise SetControlImage picks the
    ''' alignment from Style, Alignment and whether an image is shown.
    ''' </summary>
    Private _textAlign As ContentAlignment = ContentAlignment.MiddleLeft
    Private _useMaskColor As Boolean 'stores whether or not we need to apply the mask color
    Private _useTextAlignment As Boolean

    ''' <summary>
    ''' Registered through the DragMode setter, which passes this handler to VB6Utils.SetDragMode;
    ''' each mouse move is forwarded to CheckAutomaticDrag.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' With no argument, a drag is started (vbBeginDrag); the work is left to
    ''' VB6Utils.StartDragDrop.
    ''' </summary>
    Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    'This method handles VB6 option button behavior
    ' They all handle the behavior of any peer option buttons' TabStop properties.
    '  i.e. VB6 option buttons only have one tab stop in a container at any given time.
    ' .NET allows all option buttons to be tab stops, so this disables it.
    Private Sub EnsureTabStop()
        ' Only the checked button does the update, so an unchecked button's CheckedChanged call
        ' changes no tab stops.
        If Me.Value Then
            ' Container is the classic container from VB6Utils.GetControlContainer, not the
            ' WinForms Parent; if that is not a Control, TryCast gives Nothing and no tab stops
            ' change.
            Dim theParent As System.Windows.Forms.Control = TryCast(Me.Container, System.Windows.Forms.Control)
            If theParent IsNot Nothing AndAlso theParent.HasChildren Then
                For Each control As System.Windows.Forms.Control In theParent.Controls
                    Dim option_button As VB6OptionButton = TryCast(control, VB6OptionButton)
                    If option_button IsNot Nothing Then
                        ' Each VB6OptionButton in the same container gets TabStop equal to its own
                        ' Value; other controls in the container keep their TabStop.
                        option_button.TabStop = option_button.Value
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Omitted top, width and height reach VB6Utils.Move as Single.MinValue.
    ''' </summary>
    Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' The base call runs first, so ordinary CheckedChanged handlers see the change before tab
    ''' stops are updated and Click is raised.
    ''' </summary>
    Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
        MyBase.OnCheckedChanged(e)
        EnsureTabStop()
        If Not _ignoreClickEvents Then
            SetControlImage()
            ' Click is raised only on becoming checked, so the sibling that RadioButton grouping
            ' unchecks raises none.
            If Checked Then
                OnClickEvent()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overridable, so a derived button can replace or suppress Click; the event is raised by name
    ''' through the dispatcher.
    ''' </summary>
    Protected Overridable Sub OnClickEvent()
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ' Enter, over and leave all go through ProcessDragOver and differ only in the
        ' DragOverConstants state.
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies no DragEventArgs, so VB6Utils.CreateDragEventArgs builds one for the
        ' shared dispatch path.
        Dim args As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        MyBase.OnEnabledChanged(e)
        ' SetControlImage depends on Enabled: a disabled graphical button shows DisabledPicture,
        ' and only enabled checked buttons get the lightened back color.
        SetControlImage()
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        If AutoCheckOnFocus AndAlso Me.Enabled Then
            ' Checked is set before GotFocus is raised. For a button that was unchecked,
            ' OnCheckedChanged runs first, so handlers see Click and then GotFocus.
            Checked = True
        End If
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base method, and with it any WinForms HelpRequested handler, runs only when
        ' VB6Utils.ShowHelp reports that it did not show help.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Base handlers run first, then the key event is dispatched by name; KeyPress uses its own
        ' helper because it takes KeyPressEventArgs.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The three mouse overrides pass the WinForms args unchanged to DispatchMouseEvent
        ' together with the event name.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        MyBase.OnParentChanged(e)
        ' Recomputes the look after reparenting, which also puts the stored BackColor back onto
        ' the base control.
        SetControlImage()
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' The same CancelEventArgs goes to both the base handlers and DispatchValidate, so a
        ' Cancel set by the base handlers is already in place when DispatchValidate receives it.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' Both conversions are Widening, so the button can be assigned to and from VB6Variant without
    ''' an explicit cast; VB6Variant's generic converters do the work.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6OptionButton) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6OptionButton
        Return VB6Variant.ConvertToType(Of VB6OptionButton)(var)
    End Operator

    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        ' Passes the enter/over/leave state to VB6Utils.DispatchOLEDragOverEvent along with the
        ' drag args.
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    'Sets the value of the button without raising events
    Sub ResetValue(Optional ByVal newValue As Boolean = False)
        ' Set before any Checked assignment so every CheckedChanged the assignments cause skips
        ' Click and SetControlImage.
        _ignoreClickEvents = True
        ' With newValue True, assigning the opposite value first means at least one CheckedChanged
        ' fires even when Checked already equals newValue. With newValue False, this line is
        ' skipped so that no sibling is unchecked.
        If newValue Then Checked = Not newValue 'Use checked property to avoid Value property handling for buttons

        Checked = newValue
        ' Cleared afterwards so later user or code changes raise Click again.
        _ignoreClickEvents = False
    End Sub

    'Mimics Visual Basic's option button/check box image rendering
    Private Sub SetControlImage()
        ' Starts as the stored back color (the BackColor property reads _backColor). It is changed
        ' only for an enabled, checked graphical button, despite its name.
        Dim white As Color = Me.BackColor
        ' Standard style: no image, and unless UseTextAlignment is set, the text goes to the side
        ' given by Alignment. Right-justified gives MiddleRight and anything else gives
        ' MiddleLeft.
        If Me.Style = VBRUN.ButtonConstants.vbButtonStandard Then
            MyBase.Appearance = System.Windows.Forms.Appearance.Normal
            Image = Nothing
            If UseTextAlignment Then
                MyBase.TextAlign = TextAlign
            ElseIf Alignment <> VBRUN.AlignmentConstants.vbRightJustify Then
                MyBase.TextAlign = ContentAlignment.MiddleLeft
            Else
                MyBase.TextAlign = ContentAlignment.MiddleRight
            End If
        Else
            ' Graphical style: DisabledPicture wins when disabled, then DownPicture when checked,
            ' else Picture, which may be Nothing and leave no image.
            MyBase.Appearance = System.Windows.Forms.Appearance.Button
            ImageAlign = ContentAlignment.MiddleCenter
            If (Not Enabled) AndAlso DisabledPicture IsNot Nothing Then
                Image = DisabledPicture
            ElseIf Value AndAlso DownPicture IsNot Nothing Then
                Image = DownPicture
            Else
                Image = Picture
            End If

            If UseTextAlignment Then
                MyBase.TextAlign = TextAlign
            ElseIf Image IsNot Nothing Then
                ' When an image is shown, the default caption moves below it (BottomCenter)
                ' because the image is centered.
                MyBase.TextAlign = ContentAlignment.BottomCenter
            Else
                MyBase.TextAlign = ContentAlignment.MiddleCenter
            End If

            'Option buttons can't be pushed yet, so their backcolor goes
            ' halfway towards white over the image
            If Enabled AndAlso Me.Checked Then
                ' Each channel moves halfway to 255 with integer division, and alpha is forced to
                ' 255. For example, (200, 100, 0) becomes (227, 177, 127).
                white = Color.FromArgb(255, Math.Min(255, white.R + (255 - white.R) \ 2), _
                                       Math.Min(255, white.G + (255 - white.G) \ 2), _
                                       Math.Min(255, white.B + (255 - white.B) \ 2))
            End If
        End If
        ' Written to MyBase.BackColor, not the overloaded property, so _backColor keeps the
        ' unlightened color. Repeated calls therefore never lighten it twice.
        MyBase.BackColor = white
    End Sub

    Sub SetFocus()
        Focus()
    End Sub

    ''' <summary>
    ''' Works on BackgroundImage, not Picture. Each call with a real mask color replaces
    ''' BackgroundImage with a new Bitmap copy whose MaskColor pixels are made transparent.
    ''' </summary>
    Private Sub SetMaskColor()
        If UseMaskColor Then
            If (MaskColor.Equals(VB6Utils.Transparent_Color) = False) AndAlso (BackgroundImage IsNot Nothing) Then
                Dim maskedImage As New Bitmap(BackgroundImage)
                maskedImage.MakeTransparent(MaskColor)
                BackgroundImage = maskedImage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes _textAlign directly without a redraw. Setting UseTextAlignment then calls
    ''' SetControlImage, so one redraw covers both. With force False, the alignment is stored but
    ''' the style-based defaults stay in effect.
    ''' </summary>
    Sub SetTextAlignment(ByVal align As ContentAlignment, Optional ByVal force As Boolean = True)
        _textAlign = align
        UseTextAlignment = force
    End Sub

    ''' <summary>
    ''' Found by the designer's ShouldSerialize naming pattern, and used in place of a DefaultValue
    ''' attribute on MaskColor. The color is written only when it differs from Transparent_Color.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
   Function ShouldSerializeMaskColor() As Boolean
        Return Not _maskColor.Equals(VB6Utils.Transparent_Color)
    End Function

    Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' Position 0 is the default argument; VB6Utils.ZOrder decides what each value does.
    ''' </summary>
    Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

#Region "Added Properties"
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Property Alignment() As VBRUN.AlignmentConstants
        Get
            ' Derived from CheckAlign rather than stored: only MiddleRight reads as
            ' right-justified, so for example TopRight reads as vbLeftJustify.
            If CheckAlign = ContentAlignment.MiddleRight Then
                Return VBRUN.AlignmentConstants.vbRightJustify
            Else
                Return VBRUN.AlignmentConstants.vbLeftJustify
            End If
        End Get
        Set(ByVal value As VBRUN.AlignmentConstants)
            Select Case value
                Case VBRUN.AlignmentConstants.vbLeftJustify
                    CheckAlign = ContentAlignment.MiddleLeft
                Case VBRUN.AlignmentConstants.vbRightJustify
                    CheckAlign = ContentAlignment.MiddleRight
                ' Values other than the two justify constants go to
                ' VB6Errors.InvalidPropertyValue.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            SetControlImage()
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Property Appearance() As VB6AppearanceConstants
        Get
            ' Only FlatStyle.Flat reads as Flat; Standard, Popup and System all read as ThreeD.
            If (FlatStyle = FlatStyle.Flat) Then
                Return VB6AppearanceConstants.Flat
            Else
                Return VB6AppearanceConstants.ThreeD
            End If
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            Select Case value
                Case VB6AppearanceConstants.Flat
                    FlatStyle = FlatStyle.Flat
                Case VB6AppearanceConstants.ThreeD
                    FlatStyle = FlatStyle.Standard
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Hides the base BackColor. The value is stored, and SetControlImage works out what is
    ''' painted, so reading it returns the stored color, not a lightened one.
    ''' </summary>
    Overloads Property BackColor() As Color
        Get
            Return _backColor
        End Get
        Set(ByVal value As Color)
            _backColor = value
            SetControlImage()
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Overloads Property Caption() As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            ' Reads return Text as it is; writes pass through VB6Utils.SetCaption before reaching
            ' Text.
            Text = VB6Utils.SetCaption(value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Overloads Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)

        End Set
    End Property

    <Category("Appearance"), DefaultValue(GetType(Image), Nothing), _
     Localizable(True), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Overloads Property DisabledPicture() As Image
        Get
            Return _disabledPicture
        End Get
        Set(ByVal value As Image)
            _disabledPicture = value
            SetControlImage()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(GetType(Image), Nothing), _
     Localizable(True), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Overloads Property DownPicture() As Image
        Get
            Return _downPicture
        End Get
        Set(ByVal value As Image)
            _downPicture = value
            SetControlImage()
        End Set
    End Property

    <DefaultValue(VBRUN.DragModeConstants.vbManual)> _
    Overloads Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get

        Set(ByVal value As VBRUN.DragModeConstants)
            ' The setter never assigns _dragMode itself; it hands the field, the new value and the
            ' mouse-move handler to VB6Utils.SetDragMode.
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Me.Control_MouseMoveDD)

        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal value As Boolean)
            ' Each of the four style properties reads its flag from Font and writes through
            ' SetVB6FontStyle with the matching FontStyle.
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Bold, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Italic, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Shadows Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal value As String)
            ' A new Font is built only when the name changes, keeping the current size and style;
            ' FontSize below does the same for size.
            If value <> FontName Then
                MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Shadows Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal value As Single)
            If value <> FontSize Then
                MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Strikeout, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Underline, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Overloads Property Height() As Single Implements IVB6Control.Height
        Get
            ' Height, Left, Top and Width are Singles converted by VB6Utils in both directions
            ' rather than read from the base Int32 bounds.
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Overloads Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    <Category("Appearance"), _
     Localizable(True)> _
    Property MaskColor() As Color
        Get
            Return _maskColor
        End Get
        Set(ByVal value As Color)
            _maskColor = value
            SetMaskColor()
        End Set
    End Property

    <Browsable(False), DefaultValue(GetType(Icon), Nothing), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Overloads Property MouseIcon() As Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As Icon)
            ' The cursor is set from the stored MousePointer together with the new icon before the
            ' icon is stored. MousePointer does the reverse, so the cursor always reflects both
            ' values.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    <Browsable(False), DefaultValue(VBRUN.MousePointerConstants.vbDefault)> _
    Overloads Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    ReadOnly Property NetObject() As RadioButton
        Get
            ' Returns this instance typed as RadioButton, which reaches base members this class
            ' hides with Overloads or Shadows, such as BackColor and TextAlign.
            Return Me
        End Get
    End Property

    <Category("Behavior"), _
     DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), _
     Localizable(True)> _
    Overloads Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' AllowDrop is on for every mode except vbOLEDropNone, so the drag overrides above
            ' only receive events when a drop mode is set.
            AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone

        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Overloads ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Category("Appearance"), _
     DefaultValue(GetType(Image), Nothing), _
     Localizable(True), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Overloads Property Picture() As Image
        Get
            Return _picture
        End Get
        Set(ByVal value As Image)
            _picture = value
            SetControlImage()
        End Set
    End Property

    <Browsable(True), DefaultValue(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Category("Appearance"), _
     Localizable(True)> _
    Overloads Property RightToLeft() As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    <Category("Appearance"), _
     DefaultValue(VBRUN.ButtonConstants.vbButtonStandard), _
     Localizable(True), _
     RefreshProperties(RefreshProperties.All)> _
    Overloads Property Style() As VBRUN.ButtonConstants
        Get
            Return _style
        End Get
        Set(ByVal value As VBRUN.ButtonConstants)
            ' Only the standard and graphical constants are accepted. Any other value reports an
            ' error and exits before anything is stored or redrawn.
            Select Case value
                Case VBRUN.ButtonConstants.vbButtonStandard, VBRUN.ButtonConstants.vbButtonGraphical
                    _style = value
                    If value = VBRUN.ButtonConstants.vbButtonStandard Then
                        ' SetControlImage sets Appearance again just after this; the early
                        ' assignment keeps the base control in step even before the redraw.
                        MyBase.Appearance = System.Windows.Forms.Appearance.Normal
                    Else
                        MyBase.Appearance = System.Windows.Forms.Appearance.Button
                    End If
                Case Else : VB6Errors.InvalidPropertyValue(Nothing) : Exit Property
            End Select
            SetControlImage()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(System.Drawing.ContentAlignment.MiddleLeft)> _
    Overloads Property TextAlign() As ContentAlignment
        Get
            Return _textAlign
        End Get
        Set(ByVal value As ContentAlignment)
            ' Hides the base TextAlign. SetControlImage copies it to the base only while
            ' UseTextAlignment is True.
            _textAlign = value
            SetControlImage()
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Overloads Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    <Category("Appearance"), DefaultValue(False), _
     Localizable(True)> _
    Property UseMaskColor() As Boolean
        Get
            Return _useMaskColor
        End Get
        Set(ByVal value As Boolean)
            _useMaskColor = value
            ' Masking runs only when this is turned on; turning it off does not touch
            ' BackgroundImage.
            SetMaskColor()
        End Set
    End Property

    <Category("Appearance"), DefaultValue(False), _
     Description("Forces using the .NET TextAlignment property instead of mimicking VB6 behavior")> _
    Property UseTextAlignment() As Boolean
        Get
            Return _useTextAlignment
        End Get
        Set(ByVal value As Boolean)
            _useTextAlignment = value
            ' Switching between the stored TextAlign and the style defaults needs a redraw, so the
            ' setter calls SetControlImage.
            SetControlImage()
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Property Value() As Boolean
        Get
            Return Me.Checked
        End Get
        Set(ByVal value As Boolean)
            ' An unchanged value returns early. Assigning True otherwise checks the button through
            ' Checked, so OnCheckedChanged raises Click unless ResetValue is running.
            If Checked = value Then Exit Property
            Me.Checked = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Overloads Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property


#End Region


End Class
