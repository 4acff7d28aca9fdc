' A WinForms CheckBox subclass that presents the VB6 CheckBox property, method and event surface.
' Most properties either keep their value in a private field or hand the work to VB6Utils helpers.
' Many setters call SetControlImage, which rebuilds the base Appearance, Image, TextAlign and
' BackColor from Style, Alignment, UseTextAlignment, the three pictures, Enabled and the check
' state. Every check-state change runs through OnCheckStateChanged: it marks DataChanged,
' refreshes the visuals, raises Click and then pushes the value to RealDataSource. DataSource and
' DataMember setters re-resolve that data source, and BoundValue converts between Value and a
' Boolean or Nothing.
Imports System.Runtime.CompilerServices
Imports VBLibrary.Events
Imports System.ComponentModel
Imports System.Drawing.Design

<DefaultEvent("Click")>
<ToolboxBitmap(GetType(CheckBox))>
<ComponentModel.ToolboxItem(True)>
<VB6Object("VB.CheckBox", DefaultMember:="Value", DefaultPropertyValues:="BackColor=&H8000000F,ForeColor=&H80000012")>
Public Class VB6CheckBox
    Inherits CheckBox
    Implements IVB6Control
    Implements IVB6BoundControl
    Implements IClassicDragDrop

    ''' <summary>
    ''' The On* overrides further down raise these events by passing their names as strings to
    ''' VB6EventDispatcher.Raise and the VB6Utils dispatch helpers, so keep those strings matching
    ''' these declarations.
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
    ''' Set to True on each check-state change in OnCheckStateChanged; this class clears it only
    ''' when a caller assigns DataChanged.
    ''' </summary>
    Private _DataChanged As Boolean
    Private _DragIcon As Bitmap
    Private _HelpContextID As Integer
    Private _RealDataSource As IVB6DataSource
    Private _WhatsThisHelpID As Integer
    ''' <summary>
    ''' Holds the colour the caller asked for; in graphical style the base BackColor may get a
    ''' lightened copy of it, so read this field rather than MyBase.BackColor.
    ''' </summary>
    Private _backColor As Color
    Private _dataField As String = ""
    Private _dataFormat As VB6StdDataFormat
    Private _dataFormatValues As String = ""
    Private _dataMember As String = ""
    Private _dataSource As Object
    Private _disabledPicture As Image
    Private _downPicture As Image
    Private _dragMode As VBRUN.DragModeConstants
    ''' <summary>
    ''' Starts at VB6Utils.Transparent_Color, which SetMaskColor and ShouldSerializeMaskColor both
    ''' treat as "no mask colour chosen".
    ''' </summary>
    Private _maskColor As Color = VB6Utils.Transparent_Color
    Private _mouseIcon As Icon
    Private _mousePointer As VBRUN.MousePointerConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    Private _picture As Image
    Private _style As VBRUN.ButtonConstants
    ''' <summary>
    ''' Reaches MyBase.TextAlign only while UseTextAlignment is True; otherwise SetControlImage
    ''' picks the alignment itself.
    ''' </summary>
    Private _textAlign As ContentAlignment = ContentAlignment.MiddleLeft
    Private _useMaskColor As Boolean
    Private _useTextAlignment As Boolean

    ''' <summary>
    ''' Hooked or unhooked by VB6Utils.SetDragMode; on each mouse move it lets VB6Utils check
    ''' whether an automatic drag should begin.
    ''' </summary>
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Alignment() As VBRUN.AlignmentConstants
        Get
            ' Alignment is not stored but read back from CheckAlign. Only MiddleRight counts as
            ' right-justified, so any other placement, even TopRight, reads back as vbLeftJustify.
            If CheckAlign = ContentAlignment.MiddleRight Then
                Return VBRUN.AlignmentConstants.vbRightJustify
            Else
                Return VBRUN.AlignmentConstants.vbLeftJustify
            End If
        End Get
        Set(value As VBRUN.AlignmentConstants)
            ' Values other than the two constants go to VB6Errors.InvalidPropertyValue and leave
            ' CheckAlign as it was. SetControlImage runs after the Select so the caption alignment
            ' follows the new check position.
            Select Case value
                Case VBRUN.AlignmentConstants.vbLeftJustify : CheckAlign = ContentAlignment.MiddleLeft
                Case VBRUN.AlignmentConstants.vbRightJustify : CheckAlign = ContentAlignment.MiddleRight
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            SetControlImage()
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Appearance() As VB6AppearanceConstants
        Get
            ' Only FlatStyle.Flat maps back to Flat; Standard, Popup and System all read as
            ' ThreeD.
            If FlatStyle = FlatStyle.Flat Then
                Return VB6AppearanceConstants.Flat
            Else
                Return VB6AppearanceConstants.ThreeD
            End If
        End Get
        Set(value As VB6AppearanceConstants)
            Select Case value
                Case VB6AppearanceConstants.Flat : FlatStyle = FlatStyle.Flat
                Case VB6AppearanceConstants.ThreeD : FlatStyle = FlatStyle.Standard
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Shadows the base property so the stored colour stays the caller's choice while
    ''' SetControlImage decides what is actually painted.
    ''' </summary>
    Public Shadows Property BackColor() As Color
        Get
            Return _backColor
        End Get
        Set(value As Color)
            _backColor = value
            SetControlImage()
        End Set
    End Property
    Private Property BoundValue As Object Implements IVB6BoundControl.BoundValue
        Get
            ' Unchecked maps to False, Checked to True, and Grayed to Nothing, which is how an
            ' undecided state reaches the bound field.
            Select Case Value
                Case VBRUN.CheckBoxConstants.vbUnchecked : Return False
                Case VBRUN.CheckBoxConstants.vbChecked : Return True
                Case Else : Return Nothing
            End Select
        End Get
        Set(value As Object)
            ' Boolean.Equals matches only a boxed Boolean, so Nothing, DBNull, an Integer 1 or the
            ' string "True" all fall through to vbGrayed. Assigning Value raises
            ' OnCheckStateChanged only when the state really changes, and that in turn raises
            ' Click and calls UpdateDataSource.
            If True.Equals(value) Then
                Me.Value = VBRUN.CheckBoxConstants.vbChecked
            ElseIf False.Equals(value) Then
                Me.Value = VBRUN.CheckBoxConstants.vbUnchecked
            Else
                Me.Value = VBRUN.CheckBoxConstants.vbGrayed
            End If
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Caption() As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            ' The text passes through VB6Utils.SetCaption before it is stored, and the getter
            ' returns whatever the base Text then holds.
            MyBase.Text = VB6Utils.SetCaption(value)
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
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return _DataChanged
        End Get
        Set(value As Boolean)
            _DataChanged = value
        End Set
    End Property
    <Category("Data")>
    <DefaultValue("")>
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return _dataField
        End Get
        Set(value As String)
            ' The name is normalised by FixNullString0 before VB6Utils.SetDataField is given this
            ' control, so the helper reads the new field name.
            _dataField = VB6Support.FixNullString0(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created lazily, so the getter never returns Nothing, even right after DataFormat has
            ' been set to Nothing.
            If _dataFormat Is Nothing Then _dataFormat = New VB6StdDataFormat
            Return _dataFormat
        End Get
        Set(value As VB6StdDataFormat)
            _dataFormat = value
        End Set
    End Property
    <Browsable(False)>
    <DefaultValue("")>
    Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return _dataFormatValues
        End Get
        Set(value As String)
            ' Keeps the string that VB6Utils.SetDataFormatValues returns, not the raw argument.
            _dataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property
    <Category("Data")>
    <DefaultValue("")>
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return _dataMember
        End Get
        Set(value As String)
            _dataMember = VB6Support.FixNullString0(value)
            ' The field is updated before the call so the helper sees the new DataMember together
            ' with the current DataSource and RealDataSource.
            VB6Utils.SetRealDataSource(Me, RealDataSource, DataSource, DataMember)
        End Set
    End Property
    <Category("Data")>
    <DefaultValue(GetType(Object), Nothing)>
    <Editor(GetType(DataSourceEditor), GetType(UITypeEditor))>
    <TypeConverter(GetType(DataSourceConverter))>
    Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return _dataSource
        End Get
        Set(value As Object)
            ' Same order as DataMember: store the value first, then let SetRealDataSource resolve
            ' the source from the updated pair.
            _dataSource = value
            VB6Utils.SetRealDataSource(Me, RealDataSource, DataSource, DataMember)
        End Set
    End Property
    <Category("Appearance")>
    <DefaultValue(GetType(Image), Nothing)>
    <Localizable(True)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    Public Property DisabledPicture() As Image
        Get
            Return _disabledPicture
        End Get
        Set(value As Image)
            _disabledPicture = value
            ' Pictures only show in graphical style, but the refresh runs in either style.
            SetControlImage()
        End Set
    End Property
    <Category("Appearance")>
    <DefaultValue(GetType(Image), Nothing)>
    <Localizable(True)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    Public Property DownPicture() As Image
        Get
            Return _downPicture
        End Get
        Set(value As Image)
            _downPicture = value
            SetControlImage()
        End Set
    End Property
    <Category("DragDrop")>
    <DefaultValue(GetType(Icon), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(value As Bitmap)
            _DragIcon = value
        End Set
    End Property
    <Category("DragDrop")>
    <DefaultValue(VBRUN.DragModeConstants.vbManual)>
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' The current mode and the mouse-move handler are both handed over; _dragMode is not
            ' assigned anywhere else in this class.
            VB6Utils.SetDragMode(Me, value, _dragMode, New MouseEventHandler(AddressOf Control_MouseMoveDD))
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontBold() As Boolean
        Get
            Return MyBase.Font.Bold
        End Get
        Set(value As Boolean)
            ' All four style flags (bold, italic, strikethru, underline) are routed through
            ' VB6Utils.SetVB6FontStyle, while the getters read the base Font directly.
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontItalic() As Boolean
        Get
            Return MyBase.Font.Italic
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(value As String)
            ' A Font cannot be modified, so a new one is built that keeps the current size and
            ' style. Nothing is replaced when the name has not changed.
            If value <> FontName Then MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(value As Single)
            ' Like FontName, a new Font is built only when the size differs, and it keeps the name
            ' and style.
            If value <> FontSize Then MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontStrikethru() As Boolean
        Get
            Return MyBase.Font.Strikeout
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontUnderline() As Boolean
        Get
            Return MyBase.Font.Underline
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Height() As Single Implements IVB6Control.Height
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
        Set(value As Integer)
            _HelpContextID = value
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property
    <Category("Appearance")>
    <Localizable(True)>
    Public Property MaskColor() As Color
        Get
            Return _maskColor
        End Get
        Set(value As Color)
            _maskColor = value
            ' Masking works on BackgroundImage, not on Picture, DownPicture or DisabledPicture.
            SetMaskColor()
        End Set
    End Property
    <Browsable(False)>
    <DefaultValue(GetType(Icon), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    Public Property MouseIcon() As Icon
        Get
            Return _mouseIcon
        End Get
        Set(value As Icon)
            ' The cursor is applied using the stored MousePointer plus the new icon before the
            ' icon is stored; MousePointer does the reverse, so each setter pairs its new value
            ' with the other's stored value.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property
    <Browsable(False)>
    <DefaultValue(VBRUN.MousePointerConstants.vbDefault)>
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(value As VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property
    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject() As CheckBox
        Get
            ' Returns this same instance typed as the base CheckBox, for callers that need the
            ' plain WinForms type.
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
        Set(value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' CBool makes AllowDrop True for any drop mode whose numeric value is nonzero.
            AllowDrop = CBool(value)
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property
    <Category("Appearance")>
    <DefaultValue(GetType(Image), Nothing)>
    <Localizable(True)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    Public Property Picture() As Image
        Get
            Return _picture
        End Get
        Set(value As Image)
            _picture = value
            SetControlImage()
        End Set
    End Property
    ''' <summary>
    ''' Reachable only through IVB6BoundControl. OnCheckStateChanged reads it to push changes, and
    ''' the DataMember and DataSource setters pass it to VB6Utils.SetRealDataSource.
    ''' </summary>
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return Me._RealDataSource
        End Get
        Set(value As IVB6DataSource)
            Me._RealDataSource = value
        End Set
    End Property
    <Browsable(True)>
    <Category("Appearance")>
    <DefaultValue(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Localizable(True)>
    Public Shadows Property RightToLeft() As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property
    <Category("Appearance")>
    <DefaultValue(VBRUN.ButtonConstants.vbButtonStandard)>
    <Localizable(True)>
    <RefreshProperties(RefreshProperties.All)>
    Public Property Style() As VBRUN.ButtonConstants
        Get
            Return _style
        End Get
        Set(value As VBRUN.ButtonConstants)
            Select Case value
                ' _style is assigned before SetControlImage runs, so the refresh sees the new
                ' style; any other value leaves both style and image as they were.
                Case VBRUN.ButtonConstants.vbButtonStandard, VBRUN.ButtonConstants.vbButtonGraphical : _style = value : SetControlImage()
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property
    <Category("Appearance")>
    <DefaultValue(ContentAlignment.MiddleLeft)>
    Public Shadows Property TextAlign() As ContentAlignment
        Get
            Return _textAlign
        End Get
        Set(value As ContentAlignment)
            ' Stored and refreshed, but it affects the base alignment only while UseTextAlignment
            ' is True.
            _textAlign = value
            SetControlImage()
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Top() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property
    <Category("Appearance")>
    <DefaultValue(False)>
    <Localizable(True)>
    Public Property UseMaskColor() As Boolean
        Get
            Return _useMaskColor
        End Get
        Set(value As Boolean)
            _useMaskColor = value
            ' Each call with masking on builds a new Bitmap from the current BackgroundImage and
            ' makes MaskColor pixels transparent in that copy.
            SetMaskColor()
        End Set
    End Property
    <Category("Appearance")>
    <DefaultValue(False)>
    <Description("Forces using the .NET TextAlignment property instead of mimicking VB6 behavior")>
    Public Property UseTextAlignment() As Boolean
        Get
            Return _useTextAlignment
        End Get
        Set(value As Boolean)
            _useTextAlignment = value
            SetControlImage()
        End Set
    End Property
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Value() As VBRUN.CheckBoxConstants
        Get
            ' The three CheckState members each map to one constant, so the getter returns
            ' Unchecked, Checked or Grayed.
            Select Case CheckState
                Case CheckState.Unchecked : Return VBRUN.CheckBoxConstants.vbUnchecked
                Case CheckState.Checked : Return VBRUN.CheckBoxConstants.vbChecked
                Case CheckState.Indeterminate : Return VBRUN.CheckBoxConstants.vbGrayed
            End Select
        End Get
        Set(value As VBRUN.CheckBoxConstants)
            Select Case value
                Case VBRUN.CheckBoxConstants.vbUnchecked : CheckState = CheckState.Unchecked
                Case VBRUN.CheckBoxConstants.vbChecked : CheckState = CheckState.Checked
                Case VBRUN.CheckBoxConstants.vbGrayed : CheckState = CheckState.Indeterminate
                ' An invalid value leaves CheckState unchanged.
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            ' Called here as well as in OnCheckStateChanged because assigning the current state
            ' raises no change event.
            SetControlImage()
        End Set
    End Property
    <Category("Help")>
    <DefaultValue(0)>
    <Localizable(True)>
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
    Public Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

    Sub New()
    End Sub
    Public Sub Drag(Optional action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub
    ''' <summary>
    ''' Omitted top, width and height arrive as Single.MinValue and are forwarded as they are to
    ''' VB6Utils.Move.
    ''' </summary>
    Public Overloads Sub Move(left As Single, Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub
    ''' <summary>
    ''' Order matters: base handlers run first, then DataChanged is set and the visuals updated,
    ''' then Click is raised, and only after that is the data source told. Click therefore fires for
    ''' code-driven changes too, such as Value or BoundValue assignments, not only for user clicks.
    ''' </summary>
    Protected Overrides Sub OnCheckStateChanged(e As EventArgs)
        MyBase.OnCheckStateChanged(e)
        DataChanged = True
        SetControlImage()
        OnClickEvent()
        If RealDataSource IsNot Nothing Then RealDataSource.UpdateDataSource(Me)
    End Sub
    ''' <summary>
    ''' Overridable so a derived control can change or suppress the Click raise without touching
    ''' OnCheckStateChanged.
    ''' </summary>
    Protected Overridable Sub OnClickEvent()
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub
    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub
    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub
    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no DragEventArgs, so VB6Utils builds a stand-alone set for the vbLeave
        ' notification.
        Dim args = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub
    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub
    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        SetControlImage()
    End Sub
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub
    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' The base help behaviour runs only when VB6Utils.ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then MyBase.OnHelpRequested(e)
    End Sub
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub
    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub
    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub
    ''' <summary>
    ''' Validate is raised before the click is processed; if a handler sets Cancel, the base
    ''' OnMouseClick is skipped and no MouseClick event is raised.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        Dim args As New CancelEventArgs
        VB6Utils.DispatchValidate(Me, args)
        If Not args.Cancel Then MyBase.OnMouseClick(e)
    End Sub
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
    Protected Overrides Sub OnParentChanged(e As EventArgs)
        MyBase.OnParentChanged(e)
        SetControlImage()
    End Sub
    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub
    ''' <summary>
    ''' These conversions let the control move into and out of a VB6Variant through
    ''' VB6Variant.ConvertFromType and ConvertToType.
    ''' </summary>
    Public Shared Widening Operator CType(obj As VB6CheckBox) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType([var] As VB6Variant) As VB6CheckBox
        Return VB6Variant.ConvertToType(Of VB6CheckBox)([var])
    End Operator

    Private Sub ProcessDragDrop(e As DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub
    Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub
    Private Sub SetControlImage()
        ' Starts from the stored colour; only the graphical branch may lighten it.
        Dim newBackColor = BackColor
        ' Standard style shows a normal check box with no image.
        If Style = VBRUN.ButtonConstants.vbButtonStandard Then
            MyBase.Appearance = System.Windows.Forms.Appearance.Normal
            Image = Nothing
            If UseTextAlignment Then
                MyBase.TextAlign = TextAlign
            Else
                ' Because Alignment reads CheckAlign, a box placed on the right gets right-aligned
                ' text, and every other placement gets left-aligned text.
                If Alignment <> VBRUN.AlignmentConstants.vbRightJustify Then
                    MyBase.TextAlign = ContentAlignment.MiddleLeft
                Else
                    MyBase.TextAlign = ContentAlignment.MiddleRight
                End If
            End If
        Else
            ' Graphical style draws the check box as a push button and always centres the image.
            MyBase.Appearance = System.Windows.Forms.Appearance.Button
            Me.ImageAlign = ContentAlignment.MiddleCenter
            ' Picture priority: DisabledPicture when disabled, DownPicture when checked, otherwise
            ' Picture, which may be Nothing. Grayed is not vbChecked, so a grayed button shows
            ' Picture.
            If Not Me.Enabled AndAlso DisabledPicture IsNot Nothing Then
                Image = DisabledPicture
            ElseIf Value = VBRUN.CheckBoxConstants.vbChecked AndAlso DownPicture IsNot Nothing Then
                Image = DownPicture
            Else
                Image = Picture
            End If
            If UseTextAlignment Then
                MyBase.TextAlign = TextAlign
            Else
                ' When an image is shown, the caption moves to the bottom centre so it sits below
                ' the centred picture.
                If Image IsNot Nothing Then
                    MyBase.TextAlign = ContentAlignment.BottomCenter
                Else
                    MyBase.TextAlign = ContentAlignment.MiddleCenter
                End If
            End If
            ' Each channel moves halfway toward 255 using integer division, so an R of 240 becomes
            ' 240 + 15 \ 2 = 247 and a channel of 0 becomes 127; alpha is forced to 255. The base
            ' Checked property is also True for Indeterminate, so grayed buttons are lightened
            ' too.
            If Enabled AndAlso Checked Then newBackColor = Color.FromArgb(255, Math.Min(255, newBackColor.R + (255 - newBackColor.R) \ 2), Math.Min(255, newBackColor.G + (255 - newBackColor.G) \ 2), Math.Min(255, newBackColor.B + (255 - newBackColor.B) \ 2))
        End If
        ' Written in both styles, so standard style paints the stored colour unchanged.
        MyBase.BackColor = newBackColor
    End Sub
    Public Sub SetFocus()
        Focus()
    End Sub
    Private Sub SetMaskColor()
        If UseMaskColor Then
            ' Nothing happens while the mask colour is still the Transparent_Color default or
            ' there is no background image.
            If Not MaskColor.Equals(VB6Utils.Transparent_Color) AndAlso BackgroundImage IsNot Nothing Then
                Dim bm = New Bitmap(BackgroundImage)
                bm.MakeTransparent(MaskColor)
                BackgroundImage = bm
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes _textAlign directly, skipping the TextAlign setter's refresh, and then relies on the
    ''' UseTextAlignment setter to call SetControlImage. With force False the alignment is stored
    ''' but not applied.
    ''' </summary>
    Public Sub SetTextAlignment(align As ContentAlignment, Optional force As Boolean = True)
        _textAlign = align
        Me.UseTextAlignment = force
    End Sub
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Function ShouldSerializeMaskColor() As Boolean
        ' The designer writes MaskColor only when it differs from the Transparent_Color default.
        Return Not _maskColor.Equals(VB6Utils.Transparent_Color)
    End Function
    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub
    ''' <summary>
    ''' The position argument goes unchanged to VB6Utils.ZOrder; by default it is 0.
    ''' </summary>
    Public Overloads Sub ZOrder(Optional position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub
End Class
