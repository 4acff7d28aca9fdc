' Wraps the Windows Forms TextBox so that it exposes VB6-style TextBox members and events. Most
' VB6 properties are mapped onto base TextBox members such as TextAlign, ReadOnly, PasswordChar,
' ScrollBars and the selection members. Layout, tooltip, drag, help and binding work is handed to
' VB6Utils, and the Link members go through one DDEHelper that is created on first use. Appearance
' and BorderStyle share SetBorderStyle to pick the base border. DataSource and DataMember both
' re-resolve RealDataSource, and leaving the control pushes the text to it. The overridden On*
' methods call the base first and then raise the named VB6 event.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports VBLibrary.Events

''' <summary>
''' The translation list in VB6Object pairs VB6 property names with members of this class, for
''' example Locked with ReadOnly and PasswordChar with the Char-typed PasswordChar_.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(TextBox))> _
<DefaultEvent("Change")> _
<ToolboxItem(True)> _
<VB6Object("VB.TextBox", DefaultMember:="Text", TranslateProperties:="Locked=ReadOnly,PasswordChar=PasswordChar_,MultiLine=Multiline,IMEMode=ImeMode", IgnoreMembers:="")> _
Public Class VB6TextBox
    Inherits TextBox
    Implements IVB6Control
    Implements IVB6DragDropSource
    Implements IVB6BoundControl
    Implements IClassicDragDrop

#Region "Design"

    ''' <summary>
    ''' The position argument is passed unchanged to VB6Utils.ZOrder; when the caller omits it, the
    ''' value is 0.
    ''' </summary>
    Public Shadows Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

#End Region 'Design

#Region "Públicos"

    'Métodos
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        ' When no action is given, a drag begins (vbBeginDrag); other actions go to the same
        ' helper.
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Each Link method goes through the DDEHelper property, so the first call creates the helper
    ''' bound to this control.
    ''' </summary>
    Public Sub LinkExecute(ByVal command As String)
        DDEHelper.LinkExecute(command)
    End Sub

    Public Sub LinkPoke()
        DDEHelper.LinkPoke()
    End Sub

    Public Sub LinkRequest()
        DDEHelper.LinkRequest()
    End Sub

    Public Sub LinkSend()
        DDEHelper.LinkSend()
    End Sub

    ''' <summary>
    ''' Omitted top, width and height reach VB6Utils.Move as Single.MinValue, so the helper gets
    ''' that value for every argument the caller left out.
    ''' </summary>
    Public Shadows Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    ''' <summary>
    ''' Starts an OLE drag with this control as the source and Nothing as the second argument.
    ''' </summary>
    Public Sub OLEDrag() Implements IVB6DragDropSource.OLEDrag
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Calls Control.Focus and discards the Boolean it returns.
    ''' </summary>
    Public Sub SetFocus()
        Focus()
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        ' Passes the application's help file, the window handle and both help IDs, so either ID
        ' can be used for the popup.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    'Propriedades

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Alignment() As VBRUN.AlignmentConstants
        Get
            ' Maps Right and Center directly; Left and any other base value come back as
            ' vbLeftJustify.
            Select Case TextAlign
                Case HorizontalAlignment.Right : Return VBRUN.AlignmentConstants.vbRightJustify
                Case HorizontalAlignment.Center : Return VBRUN.AlignmentConstants.vbCenter
                Case Else : Return VBRUN.AlignmentConstants.vbLeftJustify
            End Select
        End Get
        Set(ByVal Value As VBRUN.AlignmentConstants)
            ' Returns early when nothing changes, so setting the current alignment again raises no
            ' Change event.
            If Value = Alignment Then Return

            Select Case Value
                Case VBRUN.AlignmentConstants.vbLeftJustify : TextAlign = HorizontalAlignment.Left
                Case VBRUN.AlignmentConstants.vbRightJustify : TextAlign = HorizontalAlignment.Right
                Case VBRUN.AlignmentConstants.vbCenter : TextAlign = HorizontalAlignment.Center
                ' Any value outside the three VB6 constants goes to InvalidPropertyValue, and
                ' TextAlign is left as it was.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            ' Change is raised here even though the text did not change; OnTextChanged raises it
            ' separately for text edits.
            VB6EventDispatcher.Raise(Me, "Change")
        End Set
    End Property

    <Category("Appearance"), _
     DefaultValue(VB6AppearanceConstants.ThreeD), _
     Localizable(True)> _
    Public Property Appearance() As VB6AppearanceConstants
        Get
            Return _appearance
        End Get
        Set(ByVal Value As VB6AppearanceConstants)
            ' Only Flat and ThreeD are accepted; the check runs before the equality test.
            If Value <> VB6AppearanceConstants.Flat AndAlso Value <> VB6AppearanceConstants.ThreeD Then VB6Errors.InvalidPropertyValue(Nothing)
            If _appearance = Value Then Return
            _appearance = Value
            ' SetBorderStyle reads both _appearance and _borderStyle, so it must run after the
            ' field is stored.
            SetBorderStyle()
        End Set
    End Property
    ''' <summary>
    ''' Together with the FixedSingle border default, this ThreeD default gives the base control a
    ''' Fixed3D border.
    ''' </summary>
    Private _appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD

    <Category("Appearance"), _
     DefaultValue(VB6BorderStyleConstants.FixedSingle), _
     Localizable(True)> _
    Public Property BorderStyle() As VB6BorderStyleConstants
        Get
            Return _borderStyle
        End Get
        Set(ByVal Value As VB6BorderStyleConstants)
            ' Only None and FixedSingle are accepted, matching the two cases SetBorderStyle
            ' distinguishes.
            If Value <> VB6BorderStyleConstants.None AndAlso Value <> VB6BorderStyleConstants.FixedSingle Then VB6Errors.InvalidPropertyValue(Nothing)
            If _borderStyle = Value Then Return
            _borderStyle = Value
            SetBorderStyle()
        End Set
    End Property
    Private _borderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle

    ''' <summary>
    ''' Reads return the current Text. Writes first convert the bound value to a String, then pass
    ''' through the Text setter, which normalizes it and truncates it to MaxLength.
    ''' </summary>
    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            Return Text
        End Get
        Set(ByVal Value As Object)
            Text = VB6Utils.ValueToBoundProperty(Of String)(Value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property [Container]() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' OnTextChanged sets this to True on every text change; nothing in this class clears it again.
    ''' </summary>
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return _DataChanged
        End Get
        Set(ByVal Value As Boolean)
            _DataChanged = Value
        End Set
    End Property
    Private _DataChanged As Boolean

    <Category("Data"), _
     DefaultValue("")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return _dataField
        End Get
        Set(ByVal Value As String)
            ' The name is normalized by FixNullString0 before VB6Utils.SetDataField reads it back
            ' from this control.
            _dataField = VB6Support.FixNullString0(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property
    Private _dataField As String = ""

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
     Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created lazily, so the getter returns an instance even after the setter has stored
            ' Nothing.
            If (_dataFormat Is Nothing) Then _dataFormat = New VB6StdDataFormat
            Return _dataFormat
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            _dataFormat = Value
        End Set
    End Property
    Private _dataFormat As VB6StdDataFormat
    Private _dataFormatValues As String = ""

    <Browsable(False), _
     DefaultValue("")> _
    Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return _dataFormatValues
        End Get
        Set(ByVal Value As String)
            ' The stored string is whatever SetDataFormatValues returns, which need not be the
            ' value that was passed in.
            _dataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
        End Set
    End Property

    <Category("Data"), _
     DefaultValue("")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return _dataMember
        End Get
        Set(ByVal value As String)
            ' The field is assigned before the call, so SetRealDataSource sees the new DataMember
            ' together with the current DataSource and RealDataSource.
            _dataMember = VB6Support.FixNullString0(value)
            VB6Utils.SetRealDataSource(Me, Me.RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property
    Private _dataMember As String = ""

    <Category("Data"), _
     DefaultValue(GetType(Object), Nothing), _
     TypeConverter(GetType(DataSourceConverter)), _
     Editor(GetType(DataSourceEditor), GetType(UITypeEditor))> _
    Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return _dataSource
        End Get
        Set(ByVal Value As Object)
            ' Same order as in DataMember: store first, then re-resolve RealDataSource from the
            ' pair.
            _dataSource = Value
            VB6Utils.SetRealDataSource(Me, Me.RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property
    Private _dataSource As Object

    Friend ReadOnly Property DDEHelper() As DDEHelper
        Get
            ' One helper per control; every Link property and method shares this instance and its
            ' state.
            If _ddeHelper Is Nothing Then _ddeHelper = New DDEHelper(Me)
            Return _ddeHelper
        End Get
    End Property
    Private _ddeHelper As DDEHelper

    <Category("DragDrop"), _
     DefaultValue(GetType(Icon), Nothing), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(ByVal Value As Bitmap)
            _DragIcon = Value
        End Set
    End Property
    Private _DragIcon As Bitmap

    <Category("DragDrop"), _
     DefaultValue(VBRUN.DragModeConstants.vbManual)> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal Value As VBRUN.DragModeConstants)
            ' The setter never writes _dragMode itself; the field and the MouseMoveDD handler are
            ' handed to SetDragMode, which receives both the old and the new mode.
            VB6Utils.SetDragMode(Me, Value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property
    Private _dragMode As VBRUN.DragModeConstants

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            ' Each style flag is switched through SetVB6FontStyle, so the other style bits of the
            ' current font are handled by that helper.
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Bold, Value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Italic, Value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal Value As String)
            ' Builds a new Font that keeps the current size and style. When the name is unchanged,
            ' no new Font is created.
            If Value <> FontName Then MyBase.Font = New System.Drawing.Font(Value, MyBase.Font.Size, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal Value As Single)
            ' Same pattern as FontName: the name and style are kept and only the size is replaced,
            ' and the step is skipped when the size is equal.
            If Value <> FontSize Then MyBase.Font = New System.Drawing.Font(MyBase.Font.Name, Value, MyBase.Font.Style)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Strikeout, Value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, Drawing.FontStyle.Underline, Value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Height() As Single Implements IVB6Control.Height
        Get
            ' The size is read and written through VB6Utils in Single units, not as the base
            ' Control.Height integer.
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetHeight(Me, Value)
        End Set
    End Property

    'De tão simples esta propriedade clássica normalmente não está presente nos controles VB6.
    <Category("Help"), _
     DefaultValue(0), _
     Localizable(True)> _
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal Value As Integer)
            _HelpContextID = Value
        End Set
    End Property
    Private _HelpContextID As Integer

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            ' The handle is returned as an Integer from VB6Utils.GetControlHandle rather than as
            ' an IntPtr.
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            ' The index is looked up by VB6Utils for this control; the class keeps no field for
            ' it.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetLeft(Me, Value)
        End Set
    End Property

    <Category("DDE"), _
     DefaultValue("")> _
    Public Property LinkItem() As String
        Get
            Return DDEHelper.LinkItem
        End Get
        Set(ByVal Value As String)
            DDEHelper.LinkItem = Value
        End Set
    End Property

    <Category("DDE"), _
     DefaultValue(0S)> _
    Public Property LinkMode() As Short
        Get
            ' The helper's LinkModeConstants value is narrowed to Short. The setter casts any
            ' Short back without checking its range.
            Return CShort(DDEHelper.LinkMode)
        End Get
        Set(ByVal Value As Short)
            DDEHelper.LinkMode = CType(Value, VBRUN.LinkModeConstants)
        End Set
    End Property

    <Category("DDE"), _
     DefaultValue(50S)> _
    Public Property LinkTimeout() As Short
        Get
            Return DDEHelper.LinkTimeout
        End Get
        Set(ByVal Value As Short)
            DDEHelper.LinkTimeout = Value
        End Set
    End Property

    <Category("DDE"), _
     DefaultValue("")> _
    Public Property LinkTopic() As String
        Get
            Return DDEHelper.LinkTopic
        End Get
        Set(ByVal Value As String)
            DDEHelper.LinkTopic = Value
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Locked() As Boolean
        Get
            ' Locked is a direct alias of ReadOnly; the VB6Object attribute records the same
            ' pairing.
            Return [ReadOnly]
        End Get
        Set(ByVal Value As Boolean)
            [ReadOnly] = Value
        End Set
    End Property

    <Browsable(False), _
     DefaultValue(GetType(Icon), Nothing), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property MouseIcon() As Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal Value As Icon)
            ' Passes the current pointer together with the new icon before storing the icon.
            ' MousePointer does the mirror image, so the cursor always reflects both values.
            VB6Utils.SetMouseCursor(Me, _mousePointer, Value)
            _mouseIcon = Value
        End Set
    End Property
    Private _mouseIcon As Icon

    <Browsable(False), _
     DefaultValue(VBRUN.MousePointerConstants.vbDefault)> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal Value As VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, Value, _mouseIcon)
            _mousePointer = Value
        End Set
    End Property
    Private _mousePointer As VBRUN.MousePointerConstants

    Public Shadows Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As System.Windows.Forms.TextBox
        Get
            ' Returns this control typed as the base TextBox, giving callers the plain Windows
            ' Forms object.
            Return Me
        End Get
    End Property

    <Category("Behavior"), _
     DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), _
     Localizable(True)> _
    Public Property OLEDragMode() As VBRUN.OLEDragConstants
        Get
            Return _oleDragMode
        End Get
        Set(ByVal Value As VBRUN.OLEDragConstants)
            ' Like DragMode, the setter does not assign _oleDragMode; SetOLEDragMode gets the
            ' field and the Control_MouseMove handler.
            VB6Utils.SetOLEDragMode(Me, Value, _oleDragMode, AddressOf Control_MouseMove)
        End Set
    End Property
    Private _oleDragMode As VBRUN.OLEDragConstants

    <Category("Behavior"), _
     DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), _
     Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal Value As VBRUN.OLEDropConstants)
            _oleDropMode = Value
            ' Any mode other than vbOLEDropNone turns on AllowDrop, so both manual and automatic
            ' modes receive drag events.
            AllowDrop = Value <> VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property
    Private _oleDropMode As VBRUN.OLEDropConstants

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False)> _
    Public Shadows Property PasswordChar() As String
        Get
            ' A NUL password character means no masking, and it is reported as an empty string,
            ' not as Chr(0).
            If Asc(MyBase.PasswordChar) <> 0 Then
                Return MyBase.PasswordChar
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            ' Only the first character is used, so "ab" sets 'a'. An empty string or Nothing
            ' stores NUL, which turns masking off in the base TextBox.
            Value = Functions.FixNullString(Value)
            If Value.Length > 0 Then
                MyBase.PasswordChar = Value.Chars(0)
            Else
                MyBase.PasswordChar = ControlChars.NullChar
            End If
        End Set
    End Property

    ''' <summary>
    ''' Char-typed view of the same base property, hidden from the editor; the VB6Object mapping
    ''' targets this member for PasswordChar.
    ''' </summary>
    <Category("Behavior"), _
     EditorBrowsable(EditorBrowsableState.Never), _
     DefaultValue(ControlChars.NullChar)> _
    Public Shadows Property PasswordChar_() As Char
        Get
            Return MyBase.PasswordChar
        End Get
        Set(ByVal Value As Char)
            MyBase.PasswordChar = Value
        End Set
    End Property

    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return _RealDataSource
        End Get
        Set(ByVal Value As IVB6DataSource)
            _RealDataSource = Value
        End Set
    End Property
    Private _RealDataSource As IVB6DataSource

    <Browsable(True), _
     DefaultValue(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
     Localizable(True), _
     Category("Appearance")> _
     Public Shadows Property RightToLeft() As Boolean
        Get
            ' VB6 exposes RightToLeft as a Boolean, so the base enum is read and written through
            ' VB6Utils.
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetRightToLeft(Me, Value)
        End Set
    End Property

    <Localizable(True), _
     Category("Appearance"), _
     DefaultValue(VBRUN.ScrollBarConstants.vbSBNone)> _
    Public Shadows Property ScrollBars() As VBRUN.ScrollBarConstants
        Get
            ' None, Horizontal and Vertical map one to one; Both and any other base value come
            ' back as vbBoth.
            Select Case MyBase.ScrollBars
                Case Windows.Forms.ScrollBars.None : Return VBRUN.ScrollBarConstants.vbSBNone
                Case Windows.Forms.ScrollBars.Horizontal : Return VBRUN.ScrollBarConstants.vbHorizontal
                Case Windows.Forms.ScrollBars.Vertical : Return VBRUN.ScrollBarConstants.vbVertical
                Case Else : Return VBRUN.ScrollBarConstants.vbBoth
            End Select
        End Get
        Set(ByVal Value As VBRUN.ScrollBarConstants)
            Select Case Value
                Case VBRUN.ScrollBarConstants.vbSBNone : MyBase.ScrollBars = Windows.Forms.ScrollBars.None
                Case VBRUN.ScrollBarConstants.vbHorizontal : MyBase.ScrollBars = Windows.Forms.ScrollBars.Horizontal
                Case VBRUN.ScrollBarConstants.vbVertical : MyBase.ScrollBars = Windows.Forms.ScrollBars.Vertical
                Case VBRUN.ScrollBarConstants.vbBoth : MyBase.ScrollBars = Windows.Forms.ScrollBars.Both
                ' An unknown constant leaves the base ScrollBars unchanged, and WordWrap is then
                ' recomputed from that unchanged value.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            ' Word wrap stays on with no scroll bars or a vertical scroll bar alone. Horizontal or
            ' both turn it off, so a horizontal bar has long lines to scroll. The value is read back
            ' from the base property after the switch, not taken from Value.
            WordWrap = (MyBase.ScrollBars = Windows.Forms.ScrollBars.None OrElse MyBase.ScrollBars = Windows.Forms.ScrollBars.Vertical)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelLength() As Integer
        Get
            Return MyBase.SelectionLength
        End Get
        Set(ByVal value As Integer)
            ' Passes straight to SelectionLength; unlike SelStart, this does not move the caret.
            MyBase.SelectionLength = value
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelStart() As Integer
        Get
            Return MyBase.SelectionStart
        End Get
        Set(ByVal value As Integer)
            ' Moves the caret, scrolls it into view, then sets the length to 0, so any selection
            ' is cleared. To select, set SelStart first and then SelLength: SelStart=5 and
            ' SelLength=3 selects characters 5 to 7.
            MyBase.SelectionStart = value
            ScrollToCaret()
            MyBase.SelectionLength = 0
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property SelText() As String
        Get
            Return MyBase.SelectedText
        End Get
        Set(ByVal value As String)
            ' Replaces the current selection, or inserts at the caret when nothing is selected.
            ' Nothing is normalized to an empty string first.
            MyBase.SelectedText = Functions.FixNullString(value)
        End Set
    End Property

    'O texto não pode conter CHR$(0) porque é terminado com este caracter.
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            ' Normalizes the value first, then truncates it to MaxLength. With MaxLength 5,
            ' "abcdefg" becomes "abcde"; a MaxLength of 0 skips the truncation.
            Value = VB6Support.FixNullString0(Value)
            If MaxLength > 0 AndAlso Value.Length > MaxLength Then Value = Value.Remove(MaxLength)
            MyBase.Text = Value
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            ' The tooltip text is kept by VB6Utils rather than in a field of this class.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetTop(Me, Value)
        End Set
    End Property

    'De tão simples esta propriedade clássica normalmente não está presente nos controles VB6.
    <Category("Help"), _
     DefaultValue(0), _
     Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            _WhatsThisHelpID = Value
        End Set
    End Property
    Private _WhatsThisHelpID As Integer

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetWidth(Me, Value)
        End Set
    End Property

#End Region 'Públicos

#Region "Eventos"

    'Propriedades
    Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
        ' Runs on Leave and pushes the value only when a real data source has been resolved;
        ' before binding it does nothing.
        If RealDataSource IsNot Nothing Then RealDataSource.UpdateDataSource(Me)
    End Sub

    'Change
    Public Shadows Event Change As VB6EventHandler
    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        ' Every text change, including one written through BoundValue, sets DataChanged before
        ' Change is raised.
        DataChanged = True
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

    'Click
    Public Shadows Event Click As VB6EventHandler
    ''' <summary>
    ''' Hooked to OnMouseClick rather than OnClick, so only mouse clicks raise the VB6 Click event
    ''' here.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    'DblClick
    Public Shadows Event DblClick As VB6EventHandler
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    'DragOver/Drop
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ' The base handlers run first; ProcessDragDrop then decides between automatic insertion
        ' and the OLEDragDrop event.
        ProcessDragDrop(e)
    End Sub

    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub
    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no DragEventArgs, so an empty one is built so that ProcessDragOver can
        ' be used for all three states.
        Dim data As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(data, VBRUN.DragOverConstants.vbLeave)
    End Sub
    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    'GotFocus
    Public Shadows Event GotFocus As VB6EventHandler
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' Falls back to the base help handling only when VB6Utils.ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    'KeyDown
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' The base handlers run before the VB6 KeyDown dispatch, and the same KeyEventArgs
        ' instance is passed on.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    'KeyPress
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        ' The KeyPressEventArgs is passed on after the base handler, so the helper works on the
        ' same instance the base saw.
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    'KeyUp
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    'LinkClose
    Public Shadows Event LinkClose As VB6EventHandler

    'LinkError
    <Obsolete("O evento LinkError não é suportado e nunca é disparado."), _
     VB6Annotation(WarningID:=VB6WarningID.LinkError)> _
    Public Shadows Event LinkError As VB6ByrefShortEventHandler

    'LinkNotify
    Public Shadows Event LinkNotify As VB6EventHandler

    'LinkOpen
    Public Shadows Event LinkOpen As VB6ByrefShortEventHandler

    'LostFocus
    Public Shadows Event LostFocus As VB6EventHandler
    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        ' Raised after the base handling, so base LostFocus subscribers run before the VB6 event.
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    'MouseDown
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The same dispatch helper serves MouseDown, MouseMove and MouseUp, told apart by the
        ' event name.
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    'MouseMove
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    'MouseUp
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    'OLEDrag/OLEDrop
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
        ' The test is for an exact match: a combined value such as copy Or move does not equal
        ' vbDropEffectMove and leaves the text in place.
        If effects = VBRUN.OLEDropEffectConstants.vbDropEffectMove Then Me.SelectedText = "" 'Método utilizado pelo VB6 para comportar-se como o eventual objeto destino durante uma operação OLEDragDrop para que seja automaticamente apagado.
    End Sub

    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        ' Feedback handling is fully delegated; effects and defaultCursors are passed ByRef so the
        ' helper can change them.
        VB6Utils.ProcessOLEGiveFeedback(effects, defaultCursors)
    End Sub

    Public Shadows Event OLESetData As VB6OLESetDataEventHandler

    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler
    Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        ' With no selection, neither data nor effects is touched. With a selection, the text is
        ' offered as vbCFText with copy and move allowed.
        If Me.SelectedText.Length > 0 Then
            data.SetData(Me.SelectedText, VBRUN.ClipBoardConstants.vbCFText)
            effects = VBRUN.OLEDropEffectConstants.vbDropEffectCopy Or VBRUN.OLEDropEffectConstants.vbDropEffectMove
        End If
    End Sub

    'Validate
    Public Shadows Event Validate As VB6CancelEventHandler
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        MyBase.OnValidating(e)
        ' The base Validating runs first, then the VB6 Validate event gets the same
        ' CancelEventArgs, so either side can cancel.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

#End Region 'Eventos

#Region "Interno"

    'Eventos
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Attached by SetOLEDragMode; on each mouse move it lets the helper decide from
        ' OLEDragMode whether an automatic OLE drag should start.
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Attached by SetDragMode for classic drag; no drag icon is passed here.
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    'Conversão de Dados
    Public Shared Widening Operator CType(ByVal obj As VB6TextBox) As VB6Variant
        ' Both conversion operators delegate to VB6Variant, which gives the control variant-style
        ' assignment in both directions.
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6TextBox
        Return VB6Variant.ConvertToType(Of VB6TextBox)(var)
    End Operator

    'Formatação do Controle
    Private Sub SetBorderStyle()
        ' BorderStyle None wins over Appearance. With FixedSingle, Flat gives FixedSingle and
        ' ThreeD gives Fixed3D.
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.None
        ElseIf Appearance = VB6AppearanceConstants.Flat Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        Else
            MyBase.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        End If
    End Sub

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        ' Drops are ignored in design mode, so no text is inserted and no event is raised.
        If VB6Utils.IsDesignMode Then Return

        ' In automatic mode, text dropped with auto-conversion allowed replaces the current
        ' selection. Drops that carry no text are ignored.
        If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then 'Completamente implícito
            If e.Data.GetDataPresent(DataFormats.Text, True) Then
                Me.SelectedText = CStr(e.Data.GetData(DataFormats.Text, True))
            End If
        Else 'Explícito ou necessário
            ' Manual mode and any other mode hand the drop to the OLEDragDrop event dispatch.
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub
    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        ' Passes the current drop mode and the text format, so the helper can judge the drag from
        ' the mode and whether text is offered.
        VB6Utils.ProcessOLEDragOver(Me, OLEDropMode, DataFormats.Text, e, state)
    End Sub

#End Region 'Interno

End Class
