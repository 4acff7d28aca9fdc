' Extends the Windows Forms Button so it behaves like a classic command button, with VB6-named
' properties, events and methods on top of the .NET control. Each .NET event override calls its
' base first, then forwards to a shared dispatch helper by event name, so the events declared here
' are raised from outside this class's own code. The look is kept in private fields, and every
' setter that affects it calls SetControlImage. SetControlImage picks the painted back color and
' the image from Style, Enabled and Value, then calls SetMaskColor and sets the text alignment.
' Mouse down and up flip _value so the pressed picture shows only while the button is held.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports VBLibrary.Events

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?

''' <summary>
''' Click is the default event for the designer; VB6Object carries the classic control name, Value
''' as default member and the default BackColor and ForeColor values as metadata.
''' </summary>
<DefaultEvent("Click"), ToolboxBitmap(GetType(System.Windows.Forms.Button)), ToolboxItem(True), VB6Object("VB.CommandButton", DefaultMember:="Value", DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012")>
Public Class VB6CommandButton
    Inherits Button
    Implements IVB6Control
    Implements IClassicDragDrop


#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    Private _DragIcon As Bitmap
    Private _HelpContextID, _WhatsThisHelpID As Integer
    ''' <summary>
    ''' Kept apart from the base BackColor: SetControlImage copies it to the base only in graphical
    ''' style and paints ButtonFace in standard style.
    ''' </summary>
    Private _backColor As Color = SystemColors.ButtonFace
    Private _disabledPicture As Image
    Private _downPicture As Image
    Private _dragMode As VBRUN.DragModeConstants
    ''' <summary>
    ''' Transparent_Color means no mask: SetMaskColor skips masking while the color equals it, and
    ''' ShouldSerializeMaskColor leaves it out of the designer code.
    ''' </summary>
    Private _maskColor As Color = VB6Utils.Transparent_Color
    ''' <summary>
    ''' The masked copy that SetMaskColor made, held so it can be disposed when the next refresh
    ''' replaces it; source pictures are never stored here.
    ''' </summary>
    Private _maskedImage As Image
    Private _mouseIcon As Icon
    Private _mousePointer As VBRUN.MousePointerConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _picture As Image
    Private _style As VBRUN.ButtonConstants
    ''' <summary>
    ''' Used only when UseTextAlignment is True; otherwise SetControlImage computes the alignment.
    ''' </summary>
    Private _textAlign As ContentAlignment = ContentAlignment.MiddleLeft
    Private _useMaskColor As Boolean
    Private _useTextAlignment As Boolean
    ''' <summary>
    ''' True only while a mouse button is held on the control or while the Value setter is raising
    ''' Click.
    ''' </summary>
    Private _value As Boolean


#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    ''' <summary>
    ''' These events are raised by name through VB6EventDispatcher.Raise(Me, NameOf(...)) or the
    ''' Dispatch helpers, not by RaiseEvent here. DragDrop and DragOver also fulfil
    ''' IClassicDragDrop.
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


#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    ''' <summary>
    ''' Runs from the MouseDown event raised by MyBase.OnMouseDown inside the OnMouseDown override,
    ''' so Value is already True and DownPicture is shown before the VB6 MouseDown handlers run.
    ''' </summary>
    Private Sub Button_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown
        _value = True
        SetControlImage()
    End Sub

    ''' <summary>
    ''' Clears the pressed state on release of any mouse button and repaints, restoring Picture or
    ''' DisabledPicture.
    ''' </summary>
    Private Sub Button_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp
        _value = False
        SetControlImage()
    End Sub

    ''' <summary>
    ''' Passed to SetDragMode as the mouse-move handler for automatic dragging; it hands each move
    ''' to CheckAutomaticDrag with no extra data.
    ''' </summary>
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        CheckAutomaticDrag(Me, e, Nothing)
    End Sub


#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    ''' <summary>
    ''' Without an argument this begins a classic drag; other DragConstants values are passed to
    ''' StartDragDrop unchanged.
    ''' </summary>
    Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' If top, width or height is left out, it arrives as Single.MinValue, which no real coordinate
    ''' equals; all four values go to VB6Utils.Move as given.
    ''' </summary>
    Public Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    ''' <summary>
    ''' Starts a manual OLE drag from this button, with Nothing as the extra argument.
    ''' </summary>
    Public Sub OLEDrag()
        StartOLEDragDrop(Me, Nothing)
    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?


#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    ''' <summary>
    ''' The base runs first so .NET Click handlers fire. If Alt is held, the click came from a
    ''' mnemonic, for example Alt+O on "&amp;OK", so focus moves to the button when it can take
    ''' focus. The VB6 Click is raised last.
    ''' </summary>
    Protected Overrides Sub OnClick(e As EventArgs)
        MyBase.OnClick(e)

        ' Handle hotkeys
        If Not Focused AndAlso CanFocus AndAlso Control.ModifierKeys = Keys.Alt Then
            Focus()
        End If

        VB6EventDispatcher.Raise(Me, NameOf(Click))
    End Sub

    ''' <summary>
    ''' Drops go through ProcessDragDrop to the OLE drop dispatcher; they only arrive when
    ''' OLEDropMode has set AllowDrop.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    ''' <summary>
    ''' Enter, over and leave share one path and differ only in the DragOverConstants state they
    ''' pass.
    ''' </summary>
    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    ''' <summary>
    ''' OnDragLeave gets no DragEventArgs, so CreateDragEventArgs builds one to send the vbLeave
    ''' state down the same path as enter and over.
    ''' </summary>
    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        Dim args As DragEventArgs = CreateDragEventArgs()
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' Repaints so DisabledPicture appears when the button is disabled and goes away when it is
    ''' enabled again.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        SetControlImage()
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, NameOf(GotFocus))
    End Sub

    ''' <summary>
    ''' The base handling, and with it any .NET HelpRequested handlers, runs only when ShowHelp
    ''' returns False for the help file and the two IDs.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        If Not VB6Utils.ShowHelp(Me, App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ''' <summary>
    ''' Key events reach the VB6 handlers after the base, so .NET handlers see them first.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        DispatchKeyEvent(Me, NameOf(KeyDown), e)
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        DispatchKeyEvent(Me, NameOf(KeyUp), e)
    End Sub

    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, NameOf(LostFocus))
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, NameOf(DblClick))
    End Sub

    ''' <summary>
    ''' MyBase.OnMouseDown raises the event that Button_MouseDown handles, so the pressed state is
    ''' set before the VB6 MouseDown dispatch.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        DispatchMouseEvent(Me, e, NameOf(MouseDown))
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        DispatchMouseEvent(Me, e, NameOf(MouseMove))
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        DispatchMouseEvent(Me, e, NameOf(MouseUp))
    End Sub

    ''' <summary>
    ''' Repaints when the parent changes, so the image and colors are applied again.
    ''' </summary>
    Protected Overrides Sub OnParentChanged(e As EventArgs)
        MyBase.OnParentChanged(e)
        SetControlImage()
    End Sub


#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    ''' <summary>
    ''' Lets the button be assigned to a VB6Variant implicitly; the reverse operator converts back
    ''' through ConvertToType.
    ''' </summary>
    Shared Widening Operator CType(obj As VB6CommandButton) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Shared Widening Operator CType(var As VB6Variant) As VB6CommandButton
        Return VB6Variant.ConvertToType(Of VB6CommandButton)(var)
    End Operator


#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    Private Sub ProcessDragDrop(e As DragEventArgs)
        DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
        DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    ''' <summary>
    ''' Central refresh called by every appearance setter. Standard style paints ButtonFace with no
    ''' image. Graphical style paints BackColor and picks an image: DisabledPicture when disabled
    ''' and set, else DownPicture when pressed and set, else Picture, which may be Nothing. Example:
    ''' graphical, enabled, mouse held, DownPicture set gives DownPicture; on release it is Picture
    ''' again. Alignment then follows UseTextAlignment or the computed default.
    ''' </summary>
    Protected Overridable Sub SetControlImage()
        If Style = VBRUN.ButtonConstants.vbButtonStandard Then
            ' MyBase.BackColor is the color that paints; the BackColor of this class only stores
            ' the wanted color.
            MyBase.BackColor = SystemColors.ButtonFace
        Else
            MyBase.BackColor = BackColor
        End If

        Dim img As Image = Nothing

        If Style <> VBRUN.ButtonConstants.vbButtonStandard Then
            If Not Enabled AndAlso DisabledPicture IsNot Nothing Then
                img = DisabledPicture
            ElseIf Value AndAlso DownPicture IsNot Nothing Then
                img = DownPicture
            Else
                img = Picture
            End If
        End If

        ' The chosen image is set before SetMaskColor, which reads Me.Image as its source.
        Me.Image = img
        Me.SetMaskColor()

        If UseTextAlignment Then
            MyBase.TextAlign = TextAlign
        Else
            ' Without an override, the caption is centred, or sits at the bottom centre below a
            ' picture in graphical style.
            If Style = VBRUN.ButtonConstants.vbButtonStandard OrElse Me.Image Is Nothing Then
                MyBase.TextAlign = ContentAlignment.MiddleCenter
            Else
                MyBase.TextAlign = ContentAlignment.BottomCenter
            End If
        End If
    End Sub


#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    Public Sub SetFocus()
        Focus()
    End Sub
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?

    ''' <summary>
    ''' When masking is on, a non-default MaskColor is set and an image is shown, this makes a
    ''' Bitmap copy of the image, turns MaskColor pixels transparent and shows the copy. Example:
    ''' Picture with a magenta background, MaskColor magenta and UseMaskColor True shows a copy with
    ''' a clear background. Only copies made here are disposed; the source images stay with their
    ''' properties.
    ''' </summary>
    Private Sub SetMaskColor()
        ' The previous copy is captured before the field is cleared, so it can still be disposed
        ' after the new image is in place.
        Dim oldMasked As Image = _maskedImage
        _maskedImage = Nothing
        If UseMaskColor AndAlso Not MaskColor.Equals(VB6Utils.Transparent_Color) AndAlso Me.Image IsNot Nothing Then
            Dim b As New Bitmap(Me.Image)
            b.MakeTransparent(MaskColor)
            Me.Image = b
            _maskedImage = b
        End If
        ' The guard keeps the image that is now shown from being disposed; a stale copy is
        ' released once the refresh has replaced it.
        If oldMasked IsNot Nothing AndAlso oldMasked IsNot Me.Image Then
            oldMasked.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Writes the field directly instead of the TextAlign setter, so only the UseTextAlignment
    ''' setter repaints, once. With force False the value is kept, but the computed alignment is
    ''' still used.
    ''' </summary>
    Public Sub SetTextAlignment(align As ContentAlignment, Optional force As Boolean = True)
        _textAlign = align
        UseTextAlignment = force
    End Sub


#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    ''' <summary>
    ''' Found by the designer's ShouldSerialize naming rule; it returns False at the default so
    ''' MaskColor is left out, and EditorBrowsable hides it from code completion.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeMaskColor() As Boolean   ' must be a function only
        Return Not _maskColor.Equals(VB6Utils.Transparent_Color)
    End Function

    ''' <summary>
    ''' Shows the What's This help for this control from the application help file, using both help
    ''' IDs.
    ''' </summary>
    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        ShowWhatsThisHelp(Me, App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' Position 0 is the default and is passed to VB6Utils.ZOrder unchanged.
    ''' </summary>
    Public Sub ZOrder(Optional position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub


#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
    ''' <summary>
    ''' Mapped onto FlatStyle. Only FlatStyle.Flat reads back as Flat; Standard, Popup and System
    ''' all read as ThreeD. Other values given to the setter go to InvalidPropertyValue.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Appearance As VB6AppearanceConstants
        Get
            If FlatStyle = FlatStyle.Flat Then
                Return VB6AppearanceConstants.Flat
            Else
                Return VB6AppearanceConstants.ThreeD
            End If
        End Get
        Set(value As VB6AppearanceConstants)
            Select Case value
                Case VB6AppearanceConstants.Flat
                    FlatStyle = FlatStyle.Flat

                Case VB6AppearanceConstants.ThreeD
                    FlatStyle = FlatStyle.Standard

                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Setting it in standard style stores the color with no visible change, until Style becomes
    ''' graphical.
    ''' </summary>
    Public Overloads Property BackColor As Color
        Get
            Return _backColor
        End Get
        Set(value As Color)
            _backColor = value
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' Cancel and Default are kept by the shared button helpers, not in fields here.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Cancel As Boolean
        Get
            Return GetButtonCancelProperty(Me)
        End Get
        Set(value As Boolean)
            SetButtonCancelProperty(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' The setter passes the value through SetCaption before storing it in Text; the getter returns
    ''' Text as is.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Caption As String
        Get
            Return Text
        End Get
        Set(value As String)
            Text = SetCaption(value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Container As Object Implements IVB6Control.Container
        Get
            Return GetControlContainer(Me)
        End Get
        Set(value As Object)
            ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property [Default] As Boolean
        Get
            Return GetButtonDefaultProperty(Me)
        End Get
        Set(value As Boolean)
            SetButtonDefaultProperty(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' The picture properties store their image and repaint. DisabledPicture is used only in
    ''' graphical style while the button is disabled.
    ''' </summary>
    <Category("Appearance"), DefaultValue(GetType(Image), Nothing), Localizable(True), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Overloads Property DisabledPicture As Image
        Get
            Return _disabledPicture
        End Get
        Set(value As Image)
            _disabledPicture = value
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' Shown only in graphical style while Value is True, which means while the mouse is held.
    ''' </summary>
    <Category("Appearance"), DefaultValue(GetType(Image), Nothing), Localizable(True), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Overloads Property DownPicture As Image
        Get
            Return _downPicture
        End Get
        Set(value As Image)
            _downPicture = value
            SetControlImage()
        End Set
    End Property

    <DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Overloads Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(Value As Bitmap)
            _DragIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' SetDragMode receives the new mode, the current _dragMode and Control_MouseMoveDD, which is
    ''' the handler that feeds CheckAutomaticDrag.
    ''' </summary>
    <DefaultValue(VBRUN.DragModeConstants.vbManual)>
    Public Overloads Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ''' <summary>
    ''' Each font style flag is read from Font and changed through SetVB6FontStyle.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontBold As Boolean
        Get
            Return Font.Bold
        End Get
        Set(value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontItalic As Boolean
        Get
            Return Font.Italic
        End Get
        Set(value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    ''' <summary>
    ''' A new Font is built only when the name differs, keeping the current size and style; setting
    ''' the same name leaves Font alone.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontName As String
        Get
            Return Font.Name
        End Get
        Set(value As String)
            If value <> FontName Then
                Font = New Font(value, Font.Size, Font.Style)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same as FontName: for example, 8.25 on an 8.25 font does nothing, while 10 rebuilds the font
    ''' with the same name and style.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontSize As Single
        Get
            Return Font.Size
        End Get
        Set(value As Single)
            If value <> FontSize Then
                Font = New Font(Font.Name, value, Font.Style)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontStrikethru As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontUnderline As Boolean
        Get
            Return Font.Underline
        End Get
        Set(value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    ''' <summary>
    ''' The position and size properties shadow the Integer base members with Single values, read
    ''' and written through helpers.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Height As Single Implements IVB6Control.Height
        Get
            Return GetHeight(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Overloads Property HelpContextID As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(Value As Integer)
            _HelpContextID = Value
        End Set
    End Property

    ''' <summary>
    ''' The handle is returned as an Integer by GetControlHandle.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            Return GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            Return GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Left As Single Implements IVB6Control.Left
        Get
            Return GetLeft(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    <Category("Appearance"), Localizable(True)>
    Public Overloads Property MaskColor As Color
        Get
            Return _maskColor
        End Get
        Set(value As Color)
            _maskColor = value
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' Each of MouseIcon and MousePointer calls SetMouseCursor with the pair as it will be after
    ''' the change, then stores its own field.
    ''' </summary>
    <Browsable(False), DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Overloads Property MouseIcon As Icon
        Get
            Return _mouseIcon
        End Get
        Set(Value As Icon)
            SetMouseCursor(Me, _mousePointer, Value)
            _mouseIcon = Value
        End Set
    End Property

    <Browsable(False), DefaultValue(VBRUN.MousePointerConstants.vbDefault)>
    Public Overloads Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(value As VBRUN.MousePointerConstants)
            SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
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

    ''' <summary>
    ''' Returns this same instance typed as the .NET Button.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads ReadOnly Property NetObject As Button
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' AllowDrop is True for any mode other than vbOLEDropNone, which is what lets the OnDrag
    ''' overrides above fire at all.
    ''' </summary>
    <Category("Behavior"), DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), Localizable(True)>
    Public Overloads Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            Return GetControlParent(Me)
        End Get
    End Property

    <Category("Appearance"), DefaultValue(GetType(Image), Nothing), Localizable(True), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    Public Overloads Property Picture As Image
        Get
            Return _picture
        End Get
        Set(value As Image)
            _picture = value
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base enum with a Boolean kept by VB6Utils.
    ''' </summary>
    <Browsable(True), Category("Appearance"), DefaultValue(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Localizable(True)>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Only vbButtonGraphical and vbButtonStandard are accepted. Any other value goes to
    ''' InvalidPropertyValue and leaves the style unchanged.
    ''' </summary>
    <Category("Appearance"), DefaultValue(VBRUN.ButtonConstants.vbButtonStandard), Localizable(True)>
    Public Overloads Property Style As VBRUN.ButtonConstants
        Get
            Return _style
        End Get
        Set(value As VBRUN.ButtonConstants)
            Select Case value
                Case VBRUN.ButtonConstants.vbButtonGraphical, VBRUN.ButtonConstants.vbButtonStandard
                    _style = value
                    SetControlImage()

                Case Else
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The stored value affects the painted caption only while UseTextAlignment is True, but
    ''' setting it still repaints.
    ''' </summary>
    <Category("Appearance"), DefaultValue(ContentAlignment.MiddleLeft)>
    Public Overloads Property TextAlign As ContentAlignment
        Get
            Return _textAlign
        End Get
        Set(value As ContentAlignment)
            _textAlign = value
            SetControlImage()
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            Return GetTooltip(Me)
        End Get
        Set(value As String)
            SetTooltip(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Top As Single Implements IVB6Control.Top
        Get
            Return GetTop(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Masking applies only when this is True and MaskColor is not Transparent_Color.
    ''' </summary>
    <Category("Appearance"), DefaultValue(False), Localizable(True)>
    Public Overloads Property UseMaskColor As Boolean
        Get
            Return _useMaskColor
        End Get
        Set(value As Boolean)
            _useMaskColor = value
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' False keeps the computed alignment, MiddleCenter or BottomCenter; True applies TextAlign.
    ''' </summary>
    <Category("Appearance"), DefaultValue(False), Description("Forces using the .NET TextAlignment property instead of mimicking VB6 behavior")>
    Public Overloads Property UseTextAlignment As Boolean
        Get
            Return _useTextAlignment
        End Get
        Set(value As Boolean)
            _useTextAlignment = value
            SetControlImage()
        End Set
    End Property

    ''' <summary>
    ''' Setting True while not pressed raises the VB6 Click with Value True, then Finally resets it
    ''' to False even if a handler throws. Example: btn.Value = True lets handlers see True, and
    ''' reading it afterwards gives False. Setting False, or True while the mouse is held, does
    ''' nothing. The base OnClick is not called and the image is not refreshed.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Value As Boolean
        Get
            Return _value
        End Get
        Set(value As Boolean)
            If value And Not _value Then
                Try
                    _value = True
                    VB6EventDispatcher.Raise(Me, NameOf(Click))
                Finally
                    _value = False
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored only; ShowWhatsThis and OnHelpRequested pass it along with HelpContextID.
    ''' </summary>
    <Category("Help"), DefaultValue(0), Localizable(True)>
    Public Overloads Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(value As Integer)
            _WhatsThisHelpID = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Width As Single Implements IVB6Control.Width
        Get
            Return GetWidth(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property
End Class
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
