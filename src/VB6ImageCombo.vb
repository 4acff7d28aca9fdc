' Wraps a WinForms ComboBox as an owner-drawn image combo with a VB6-style surface: a ComboItems
' collection indexed from 1, VB6 events, data binding, classic and OLE drag-and-drop, and help.
' Each row is painted in OnDrawItem from its ComboItems entry, using an image looked up in the
' assigned ImageList plus an indentation offset. The WinForms overrides call their base first and
' then raise the matching VB6 event through VB6EventDispatcher or a VB6Utils dispatcher. Selection
' and text changes share _saveSelectedIndex, so Change fires only when the text changes under the
' last recorded index. Binding goes through RealDataSource, which DataSource and DataMember
' recompute and the Leave handler writes back to.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports VBLibrary.VBRUN
Imports VBLibrary.Events

<DefaultEvent("Change"), VB6Object("MSComctlLib.ImageCombo", AlternateName:="MSComctlLib.ImageComboCtl.2", TranslateProperties:="Locked=Locked6"), ToolboxItem(True), ToolboxBitmap(GetType(System.Windows.Forms.ComboBox))> _
Public Class VB6ImageCombo

    Inherits ComboBox

    Implements IVB6Control
    Implements IVB6BoundControl
    Implements IVB6DragDropSource
    Implements IClassicDragDrop

#Region "Private Fields"
    ''' <summary>
    ''' Item collection owned by this control and created with a reference to it. Every lookup in
    ''' this class converts the zero-based ComboBox index to this collection's index by adding 1.
    ''' </summary>
    Private ReadOnly _comboItems As New VB6ComboItems(Me)
    ''' <summary>
    ''' Index recorded by the last OnSelectedIndexChanged. It starts at -1 (no selection) and is
    ''' compared in OnTextChanged to decide whether Change is raised.
    ''' </summary>
    Private _saveSelectedIndex As Integer = -1
    ''' <summary>
    ''' Kept together with _mouseIcon, because each of the two setters passes both values to
    ''' VB6Utils.SetMouseCursor.
    ''' </summary>
    Private _mousePointer As MSComctlLib.MousePointerConstants = MSComctlLib.MousePointerConstants.ccDefault
    Private _dataField As String = ""
    Private _dataMember As String = ""
    Private _dataFormatValues As String = ""
    Private _oleDragMode As OLEDragConstants = OLEDragConstants.vbOLEDragManual
    Private _oleDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone
    Private _dragMode As DragModeConstants = DragModeConstants.vbManual
    Private _DragIcon As Bitmap
    Private _imageList As VB6ImageList
    Private _mouseIcon As Icon
    Private _dataFormat As VB6StdDataFormat
    Private _dataSource As Object
    Private _HelpContextID As Integer
    Private _Indentation As Short
    Private _WhatsThisHelpID As Integer

#End Region

    ''' <summary>
    ''' Owner drawing is required for OnDrawItem to run, which is where images and indentation are
    ''' painted; with the default draw mode only plain text would show.
    ''' </summary>
    Public Sub New()

        MyBase.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

    End Sub

#Region "Events"
    ''' <summary>
    ''' These Shadows declarations replace the WinForms events of the same name with VB6 signatures.
    ''' Several are raised below by name through VB6EventDispatcher.Raise ("Change", "Click",
    ''' "DblClick", "DropDown", "GotFocus", "LostFocus"), so those strings and these declarations
    ''' must stay matched.
    ''' </summary>
    Public Shadows Event Change As VB6EventHandler
    Public Shadows Event Click As VB6EventHandler
    Public Shadows Event DblClick As VB6EventHandler
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Shadows Event DropDown As VB6EventHandler
    Public Shadows Event GotFocus As VB6EventHandler
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Public Shadows Event LostFocus As VB6EventHandler
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event Validate As VB6CancelEventHandler
#End Region

#Region "Internal Events"
    ''' <summary>
    ''' Runs on Leave. When a data source is bound, the current value is pushed back to it as the
    ''' focus leaves. With no RealDataSource, leaving does nothing.
    ''' </summary>
    Private Sub BoundPropertyChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
        If RealDataSource IsNot Nothing Then
            RealDataSource.UpdateDataSource(Me)
        End If
    End Sub
#End Region

#Region "Control_MouseMove Handler"
    ''' <summary>
    ''' Mouse-move handler that SetOLEDragMode attaches. It lets VB6Utils decide from the current
    ''' OLEDragMode and button state whether an automatic OLE drag should start.
    ''' </summary>
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    ''' <summary>
    ''' Counterpart for the classic drag: SetDragMode attaches it, and it checks for an automatic
    ''' Drag start on mouse move.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' The default action begins a drag. The enum is passed as its integer value to the shared drag
    ''' helper.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As DragConstants = DragConstants.vbBeginDrag) Implements IVB6Control.Drag

        VB6Utils.StartDragDrop(Me, CInt(action))
    End Sub

    ''' <summary>
    ''' Used by OnTextChanged, and available to friend code such as the item collection, to raise
    ''' the VB6 Change event.
    ''' </summary>
    Protected Friend Sub FireChangeEvent()
        VB6EventDispatcher.Raise(Me, "Change")
    End Sub

    ''' <summary>
    ''' Returns the topmost visible item in the list. An empty collection returns Nothing without
    ''' querying the window. Otherwise CB_GETTOPINDEX is sent through DefWndProc, which returns a
    ''' zero-based index; a top index of 4, for example, yields ComboItems(5). A negative result
    ''' also yields Nothing.
    ''' </summary>
    Public Function GetFirstVisible() As VB6ComboItem
        If ComboItems.Count <> 0 Then
            Dim m As New Message
            m.HWnd = Handle
            m.Msg = &H15B 'CB_GETTOPINDEX
            DefWndProc(m)
            Dim first As Integer = m.Result.ToInt32
            If first >= 0 Then

                Return ComboItems(first + 1)
            End If
        End If
        Return Nothing
    End Function

    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
    End Sub

    ''' <summary>
    ''' While this control is the drag source, the effects reported back are overwritten with the
    ''' fixed value 3 whatever was passed in. defaultCursors is left unchanged.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        effects = 3
    End Sub

    ''' <summary>
    ''' Puts the selected item's text into the data object and sets effects. With no selection,
    ''' neither the data nor effects is touched.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        If SelectedItem IsNot Nothing Then
            data.SetData(SelectedItem.Text, 1)
            effects = 3
        End If
    End Sub

    ''' <summary>
    ''' Optional arguments default to Single.MinValue, which marks an argument as not given when
    ''' VB6Utils.Move receives it.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub OLEDrag() Implements IVB6DragDropSource.OLEDrag
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies no DragEventArgs, so an empty one is created to send the leave notice
        ' through the same path as enter and over.
        Dim ee As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(ee, DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' Paints one row. The background and focus rectangle are drawn first. For a valid index, the
    ''' item is read from ComboItems at index + 1, an optional image is drawn at the row's left
    ''' edge, and the text is drawn after it. An index of -1 (no item) leaves just the background.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        MyBase.OnDrawItem(e)
        e.DrawBackground()
        e.DrawFocusRectangle()
        If e.Index >= 0 Then
            Dim itm As VB6ComboItem = ComboItems(e.Index + 1)
            Dim leftPos As Integer = e.Bounds.Left
            Dim topPos As Integer = e.Bounds.Top
            'indent
            If (e.State And DrawItemState.ComboBoxEdit) = 0 Then
                leftPos += itm.Indentation * 10
            End If
            Dim img As Object = itm.Image
            ' The selected-state image replaces the normal one only when the row is selected and
            ' the item has a SelImage.
            If (e.State And DrawItemState.Selected) <> 0 AndAlso itm.SelImage IsNot Nothing Then
                img = itm.SelImage
            End If

            img = VB6Utils.ConvertImageListIndex(img, False)
            ' ListImages.FindItem returns an item with an Index counted from 1, while
            ' ImageList.Draw takes a zero-based index, hence idx - 1. The text then begins right
            ' after the image, which is one ImageSize.Width to the right.
            If ImageList IsNot Nothing AndAlso img IsNot Nothing Then
                Dim idx As Short = ImageList.ListImages.FindItem(img, False).Index
                ImageList.ImageList.Draw(e.Graphics, leftPos, topPos, idx - 1)
                leftPos += ImageList.ImageList.ImageSize.Width
            End If

            Using b As New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(itm.Text, e.Font, b, leftPos, topPos)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnDropDown(ByVal e As System.EventArgs)
        MyBase.OnDropDown(e)
        VB6EventDispatcher.Raise(Me, "DropDown")
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' VB6-style help is tried first, using the application help file and this control's IDs.
        ' WinForms help processing runs only when ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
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

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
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

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        ' The new index is recorded before the base handlers and Click run. This lets a text
        ' change that comes with the selection pass the check in OnTextChanged.
        _saveSelectedIndex = SelectedIndex
        MyBase.OnSelectedIndexChanged(e)
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        ' DataChanged is set on every text change, even when the index check below suppresses the
        ' events.
        DataChanged = True
        ' The base TextChanged and the VB6 Change are raised only when the current index equals
        ' the one last recorded by OnSelectedIndexChanged. For example, typing with no selection
        ' compares -1 to -1 and fires Change. A change seen under an index that has not yet been
        ' recorded is silent apart from DataChanged.
        If Me.SelectedIndex = _saveSelectedIndex Then
            _saveSelectedIndex = SelectedIndex
            MyBase.OnTextChanged(e)
            FireChangeEvent()
        End If
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub
    ''' <summary>
    ''' Conversions to and from VB6Variant let the control be stored in and read back from
    ''' variant-typed code.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6ImageCombo) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ImageCombo
        Return VB6Variant.ConvertToType(Of VB6ImageCombo)(var)
    End Operator

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    Public Sub SetFocus()
        Focus()
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub


#End Region

#Region "Properties"
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ComboItems() As VB6ComboItems
        Get
            Return _comboItems
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged

    <Category("Data"), DefaultValue("")> _
    Property [DataField]() As String Implements IVB6BoundControl.DataField
        Get
            Return _dataField
        End Get
        Set(ByVal Value As String)
            ' A null assignment is normalized before being stored, and the binding is then
            ' refreshed through SetDataField.
            _dataField = VB6Support.FixNullString0(Value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public Property [DataFormat]() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created on first read, so the getter never returns Nothing, even after Nothing has
            ' been assigned.
            If _dataFormat Is Nothing Then _dataFormat = New VB6StdDataFormat()
            Return _dataFormat
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            _dataFormat = Value
        End Set
    End Property

    <Browsable(False), DefaultValue("")> _
Public Property [DataFormatValues]() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return _dataFormatValues
        End Get
        Set(ByVal Value As String)
            ' Stores whatever VB6Utils.SetDataFormatValues returns, which is not necessarily the
            ' value as assigned.
            _dataFormatValues = VB6Utils.SetDataFormatValues(Me, Value)
        End Set
    End Property

    <Category("Data"), DefaultValue("")> _
    Property [DataMember]() As String Implements IVB6BoundControl.DataMember
        Get
            Return _dataMember
        End Get
        Set(ByVal Value As String)
            ' Both DataMember and DataSource recompute the real data source from the pair of
            ' current values. Whichever is set last therefore decides the binding.
            _dataMember = VB6Support.FixNullString0(Value)
            VB6Utils.SetRealDataSource(Me, _RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <Category("DragDrop"), DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(ByVal Value As Bitmap)
            _DragIcon = Value
        End Set
    End Property

    Private _RealDataSource As IVB6DataSource
    <Category("Data"), DefaultValue(GetType(Object), Nothing), Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(DataSourceConverter))> _
    Public Property [DataSource]() As Object Implements IVB6BoundControl.DataSource
        Get
            Return _dataSource
        End Get
        Set(ByVal Value As Object)
            _dataSource = Value
            VB6Utils.SetRealDataSource(Me, _RealDataSource, DataSource, DataMember)
        End Set
    End Property
    <Category("DragDrop"), DefaultValue(0)> _
    Property [DragMode]() As DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal Value As DragModeConstants)
            ' The setter does not assign _dragMode itself. It passes the field, the new value and
            ' the mouse-move handler to VB6Utils.SetDragMode.
            VB6Utils.SetDragMode(Me, Value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ''' <summary>
    ''' Shadowed only to hide it from the designer. Setting a mode other than owner-drawn would stop
    ''' OnDrawItem from painting images.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property DrawMode() As System.Windows.Forms.DrawMode
        Get
            Return MyBase.DrawMode 'DO NOT CONVERT.
        End Get
        Set(ByVal Value As System.Windows.Forms.DrawMode)
            MyBase.DrawMode = Value 'DO NOT CONVERT.
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property [Height]() As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetHeight(Me, Value)
        End Set
    End Property

    <Localizable(True), DefaultValue(0), Category("Help")> _
Public Property [HelpContextID]() As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal Value As Integer)
            _HelpContextID = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public Shadows ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    '''<summary>
    '''Gets or sets the image list control containing the images that can be displayed in the owner-drawn ComboBox.
    '''</summary>
    <Localizable(True), DefaultValue(GetType(VB6ImageList), Nothing)> _
    <Category("Behavior")> _
    Property [ImageList]() As VB6ImageList
        Get
            Return _imageList
        End Get
        Set(ByVal Value As VB6ImageList)
            _imageList = Value
            ' Row height is taken from the first image in the list, so rows fit the images. A null
            ' list, or one with no images, leaves ItemHeight unchanged.
            If Value IsNot Nothing AndAlso Value.ImageList.Images.Count > 0 Then
                Me.ItemHeight = Value.ImageList.Images(0).Height
            End If
        End Set
    End Property
    <DefaultValue(0S), Category("Appearance"), Localizable(True)> _
    Property [Indentation]() As Short
        Get
            Return _Indentation
        End Get
        Set(ByVal Value As Short)
            _Indentation = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public ReadOnly Property [Index]() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Property [Left]() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetLeft(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' Locked is expressed through DropDownStyle: only DropDownList reads as True. Setting False
    ''' always selects DropDown, so a control in Simple style reads False but changes to DropDown
    ''' when False is assigned.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public Property [Locked]() As Boolean
        Get
            Return Me.DropDownStyle = ComboBoxStyle.DropDownList
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                Me.DropDownStyle = ComboBoxStyle.DropDownList
            Else
                Me.DropDownStyle = ComboBoxStyle.DropDown
            End If
        End Set
    End Property

    ''' <summary>
    ''' Designer-facing alias of Locked. The class attribute's TranslateProperties maps the VB6
    ''' Locked property to this name.
    ''' </summary>
    <Category("Behavior"), DefaultValue(False), Localizable(True), RefreshProperties(RefreshProperties.All)> _
    Public Property [Locked6]() As Boolean
        Get 'DO NOT CONVERT - It is called by IDE.
            Return Me.Locked
        End Get
        Set(ByVal value As Boolean) 'DO NOT CONVERT - It is called by IDE.
            Me.Locked = value
        End Set
    End Property

    <Browsable(False), DefaultValue(GetType(Icon), Nothing), VB6BinaryProperty(VB6BinaryFormat.ByteArray1, -1, -1)> _
    Public Property [MouseIcon]() As Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal Value As Icon)
            ' The cursor is applied from the new icon together with the stored pointer before the
            ' field is updated. MousePointer does the same from the other side.
            VB6Utils.SetMouseCursor(Me, _mousePointer, Value)
            _mouseIcon = Value
        End Set
    End Property
    <Browsable(False), DefaultValue(MSComctlLib.MousePointerConstants.ccDefault)> _
    Public Property [MousePointer]() As MSComctlLib.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal Value As MSComctlLib.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, Value, _mouseIcon)
            _mousePointer = Value
        End Set
    End Property

    Public Shadows Property [Name]() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property [NetObject]() As ComboBox
        Get
            Return Me
        End Get
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), VB6Annotation(WarningID:=VB6WarningID.Object), Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle.")> _
    Public ReadOnly Property [Object]() As Object
        Get
            Return Me
        End Get
    End Property
    <DefaultValue(OLEDragConstants.vbOLEDragManual), Category("Behavior"), Localizable(True)> _
    Property [OLEDragMode]() As OLEDragConstants
        Get
            Return _oleDragMode
        End Get
        Set(ByVal Value As OLEDragConstants)
            ' As with DragMode, the field is handed to VB6Utils.SetOLEDragMode together with the
            ' handler that starts automatic OLE drags.
            VB6Utils.SetOLEDragMode(Me, Value, _oleDragMode, AddressOf Control_MouseMove)
        End Set
    End Property

    <DefaultValue(OLEDropConstants.vbOLEDropNone), Category("Behavior"), Localizable(True)> _
    Public Property [OLEDropMode]() As OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal Value As OLEDropConstants)
            _oleDropMode = Value
            ' Any nonzero drop mode enables AllowDrop; a zero value disables it.
            Me.AllowDrop = CBool(Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property [Parent]() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Kept private and reached through the bound-control interface. It is the target the Leave
    ''' handler updates.
    ''' </summary>
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return _RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            _RealDataSource = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property [SelectedItem]() As VB6ComboItem
        Get
            ' Translates the zero-based SelectedIndex into the collection's index by adding 1.
            ' With no selection it returns Nothing.
            If SelectedIndex >= 0 Then
                Return ComboItems(SelectedIndex + 1)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As VB6ComboItem)
            ' Nothing clears the selection. Otherwise the item's Index minus 1 is assigned, and
            ' only when it differs from the current SelectedIndex, so reselecting the current item
            ' leaves it untouched.
            If Value Is Nothing Then
                SelectedIndex = -1
            ElseIf (Value.Index - 1) <> SelectedIndex Then
                SelectedIndex = Value.Index - 1
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Property [SelLength]() As Integer
        Get
            Return SelectionLength
        End Get
        Set(ByVal Value As Integer)
            SelectionLength = Value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Property [SelStart]() As Integer
        Get
            Return SelectionStart
        End Get
        Set(ByVal Value As Integer)
            SelectionStart = Value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Property [SelText]() As String
        Get
            Return SelectedText
        End Get
        Set(ByVal Value As String)
            ' Null input is normalized by FixNullString before it replaces the selected text.
            SelectedText = Functions.FixNullString(Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Shadows Property [ToolTipText]() As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            VB6Utils.SetTooltip(Me, Value)
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property [Top]() As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetTop(Me, Value)
        End Set
    End Property

    <DefaultValue(0), Category("Help"), Localizable(True)> _
Public Property [WhatsThisHelpID]() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            _WhatsThisHelpID = Value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Overloads Property [Width]() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetWidth(Me, Value)
        End Set
    End Property
#End Region

#Region "Bind / Unbind"
    ''' <summary>
    ''' The bound value is the control's Text. Incoming values are converted to String by
    ''' ValueToBoundProperty before assignment, which in turn triggers OnTextChanged.
    ''' </summary>
    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            Return [Text]
        End Get
        Set(ByVal Value As Object)
            [Text] = VB6Utils.ValueToBoundProperty(Of String)(Value)
        End Set
    End Property


#End Region


End Class
