' Wraps a Windows Forms CheckedListBox in the classic VB ListBox programming model. Items are
' stored as private ListBoxItem wrappers that carry display text and an integer ItemData. They are
' added through AddItem, List or ItemDataValues, and NewIndex records where the latest one landed.
' Base-class overrides turn WinForms notifications into named events, raised through
' VB6EventDispatcher and VB6Utils dispatch helpers, and a saved TopIndex lets selection changes
' and some window messages synthesize Scroll. Check state is exposed as Selected and SelCount, and
' ItemCheck lets handlers change a check through a reentrancy guard. Data binding flows through
' IVB6BoundControl: each selection change marks DataChanged and pushes to RealDataSource when one
' is set.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports VBLibrary.Events

<System.Drawing.ToolboxBitmap(GetType(CheckedListBox))> _
<DefaultEvent("Click")> _
<VB6Object("VB.ListBox***", DefaultMember:="Text", IgnoreMembers:="Style|List|ItemData")> _
<ToolboxItem(True)> _
Public Class VB6CheckedListBox
    Inherits CheckedListBox
    Implements IVB6Control, IVB6BoundControl, IVB6DragDropSource, IClassicDragDrop

    ''' <summary>
    ''' Several of these events are raised by their string name ("Click", "Scroll", "GotFocus",
    ''' "ItemCheck" and others) in the overrides below, so an event's name must stay in step with
    ''' those strings.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler
    Public Event DblClick As VB6EventHandler
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Shadows Event GotFocus As VB6EventHandler
    ''' <summary>
    ''' Handlers receive the checked item's index as a Short passed by reference; OnItemCheck does
    ''' not read it back afterwards.
    ''' </summary>
    Public Shadows Event ItemCheck As VB6ByrefShortEventHandler
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Public Shadows Event LostFocus As VB6EventHandler
    Public Shadows Event MouseDown As VB6MouseEventHandler
    Public Shadows Event MouseMove As VB6MouseEventHandler
    Public Shadows Event MouseUp As VB6MouseEventHandler
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Event Scroll As VB6EventHandler
    Public Event Validate As VB6CancelEventHandler

    ''' <summary>
    ''' These two defaults together map to a Fixed3D base border in SetBorderStyle, which is also
    ''' the base ListBox default border.
    ''' </summary>
    Private _appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    Private _borderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
    Private _dataField As String = ""
    Private _dataFormat As VB6StdDataFormat
    Private _dataFormatValues As String = ""
    Private _dataMember As String = ""
    Private _dataSource As Object
    Private _dragMode As VBRUN.DragModeConstants
    ''' <summary>
    ''' Set while OnItemCheck runs its body, because the SetItemChecked call there re-enters
    ''' OnItemCheck; without the flag that would recurse.
    ''' </summary>
    Private _itemCheckHandlerIsRunning As Boolean
    Private _itemDataValues As String = ""
    Private _mouseIcon As Icon
    Private _mousePointer As VBRUN.MousePointerConstants
    ''' <summary>
    ''' -1 means no item position is currently recorded; Clear, RemoveItem and the ItemDataValues
    ''' setter all put it back to -1.
    ''' </summary>
    Private _newIndex As Integer = -1
    Private _oleDragMode As VBRUN.OLEDragConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    ''' <summary>
    ''' Last TopIndex seen by CheckScroll; it starts at 0, so the first move away from the top row
    ''' counts as a scroll.
    ''' </summary>
    Private _saveTopIndex As Integer

    ''' <summary>
    ''' Every entry in Items is expected to be one of these, because List and ItemData DirectCast to
    ''' it; ToString returns Value so the base control draws the item's text.
    ''' </summary>
    Private Class ListBoxItem
        Public ItemData As Integer
        Public Value As String

        Public Overrides Function ToString() As String
            Return Value
        End Function
    End Class
    ''' <summary>
    ''' A negative index appends and takes the position from Items.Add; otherwise the item is
    ''' inserted and later items shift down. With three items, AddItem("x") sets NewIndex to 3, and
    ''' AddItem("y", 1) sets NewIndex to 1 and moves the old item 1 to 2. An index above the count
    ''' makes Insert throw.
    ''' </summary>
    Public Sub AddItem(ByVal item As String, Optional ByVal [index] As Integer = -1)
        Dim boxItem As New ListBoxItem With {.Value = Functions.FixNullString(item)}
        If index < 0 Then
            _newIndex = Items.Add(boxItem)
        Else
            Items.Insert(index, boxItem)
            _newIndex = index
        End If
    End Sub

    ''' <summary>
    ''' Raises Scroll only when TopIndex differs from the saved value, then stores the new value, so
    ''' repeated calls without movement raise nothing.
    ''' </summary>
    Private Sub CheckScroll()
        If _saveTopIndex <> TopIndex Then
            _saveTopIndex = TopIndex
            VB6EventDispatcher.Raise(Me, "Scroll")
        End If
    End Sub

    ''' <summary>
    ''' NewIndex is reset because no recorded position survives emptying the list.
    ''' </summary>
    Public Sub Clear()
        Items.Clear()
        _newIndex = -1
    End Sub

    ''' <summary>
    ''' Handed to VB6Utils.SetOLEDragMode by the OLEDragMode setter; each mouse move lets
    ''' CheckAutomaticOLEDrag decide whether to begin an OLE drag under the current mode.
    ''' </summary>
    Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    ''' <summary>
    ''' Handed to VB6Utils.SetDragMode by the DragMode setter, for automatic classic drag on mouse
    ''' move.
    ''' </summary>
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' The base runs first so that TopIndex already reflects any scrolling the message caused
    ''' before CheckScroll compares it.
    ''' </summary>
    Protected Overrides Sub DefWndProc(ByRef m As Message)
        MyBase.DefWndProc(m)
        ' WM_SETCURSOR, WM_MOUSEWHEEL
        If m.Msg = &H20 OrElse m.Msg = &H20A Then CheckScroll()
    End Sub

    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) _
            Implements IVB6DragDropSource.OLECompleteDrag
    End Sub

    ''' <summary>
    ''' Reports the same effects value that OLEStart sets when it supplies data.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) _
            Implements IVB6DragDropSource.OLEGiveFeedback
        effects = 3
    End Sub

    ''' <summary>
    ''' Builds the drag text from the selection. With several selected indices, each item's text is
    ''' followed by a line break; for example, items "a" and "c" yield "a", newline, "c", newline.
    ''' With only SelectedIndex it is a single text with no break.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) _
            Implements IVB6DragDropSource.OLEStart
        Dim temp As New System.Text.StringBuilder
        If SelectedIndices.Count > 0 Then
            For Each element As Short In SelectedIndices
                temp.AppendLine(List(element))
            Next
        ElseIf SelectedIndex >= 0 Then
            temp.Append(List(SelectedIndex))
        End If
        ' The length is tested as a Boolean, so any nonzero length counts; with nothing selected,
        ' data and effects are left untouched.
        If temp.Length Then
            data.SetData(CStr(temp.ToString), 1)
            effects = 3
        End If
    End Sub

    ''' <summary>
    ''' Omitted top, width and height arrive as Single.MinValue, and that value is passed unchanged
    ''' to VB6Utils.Move.
    ''' </summary>
    Public Sub Move(
                    ByVal left As Single,
                    Optional ByVal top As Single = Single.MinValue,
                    Optional ByVal width As Single = Single.MinValue,
                    Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub OLEDrag() Implements IVB6DragDropSource.OLEDrag
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' In each drag override the base runs first, so standard DragDrop, DragEnter and DragOver
    ''' subscribers see the event before the dispatch helpers.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave supplies no DragEventArgs, so one is created to carry the vbLeave state
        ' through the same ProcessDragOver path.
        Dim ddEventArgs As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(ddEventArgs, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' The base help handling runs only when ShowHelp reports that it did not handle the
        ' request.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ''' <summary>
    ''' Applies the requested check at once, so an ItemCheck handler reading Selected sees the new
    ''' state. The nested OnItemCheck fired by SetItemChecked only runs the base call, because the
    ''' flag is set. After the handler, e.NewValue is rebuilt from the actual check state, so a
    ''' handler that sets Selected(index) decides the final result.
    ''' </summary>
    Protected Overrides Sub OnItemCheck(ByVal e As ItemCheckEventArgs)
        MyBase.OnItemCheck(e)

        If Not _itemCheckHandlerIsRunning Then
            _itemCheckHandlerIsRunning = True
            Try
            ' Only Checked maps to True; Unchecked and Indeterminate both clear the check here.
            SetItemChecked(e.Index, e.NewValue = CheckState.Checked)

            Dim itemIndex As Short = CShort(e.Index)
            VB6ByrefShortEventDispatcher.Raise(Me, "ItemCheck", itemIndex)
            e.NewValue = If(GetItemChecked(e.Index), CheckState.Checked, CheckState.Unchecked)

            Finally
                ' Reset in Finally so an exception from a handler does not leave later checks
                ' permanently skipped.
                _itemCheckHandlerIsRunning = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' In the key and mouse overrides below, the base runs first and the named event is raised
    ''' afterwards through the VB6Utils dispatch helpers.
    ''' </summary>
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

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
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

    ''' <summary>
    ''' Click follows selection changes, whether they come from the mouse, the keyboard or code
    ''' setting ListIndex. The data source is updated last, so Click handlers run before the value
    ''' is pushed, and the update is skipped when the control is unbound.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        DataChanged = True
        VB6EventDispatcher.Raise(Me, "Click")
        CheckScroll()
        If RealDataSource IsNot Nothing Then
            RealDataSource.UpdateDataSource(Me)
        End If
    End Sub

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' These two conversions let the control be assigned to and from a VB6Variant without an
    ''' explicit cast.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal obj As VB6CheckedListBox) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6CheckedListBox
        Return VB6Variant.ConvertToType(Of VB6CheckedListBox)(var)
    End Operator

    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As DragEventArgs, state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    ''' <summary>
    ''' RemoveAt throws for an index outside the list; on success NewIndex is cleared because
    ''' earlier positions may have shifted.
    ''' </summary>
    Public Sub RemoveItem(ByVal index As Integer)
        Items.RemoveAt(index)
        _newIndex = -1
    End Sub

    ''' <summary>
    ''' None gives no border whatever the appearance; FixedSingle gives a flat single line with Flat
    ''' and a sunken Fixed3D border with ThreeD.
    ''' </summary>
    Private Sub SetBorderStyle()
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.None
        Else
            If Appearance = VB6AppearanceConstants.Flat Then
                MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
            Else
                MyBase.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
            End If
        End If
    End Sub

    Public Sub SetFocus()
        Focus()
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

    <Category("Appearance")> _
    <DefaultValue(1)> _
    <Localizable(True)> _
    Public Property Appearance As VB6AppearanceConstants
        Get
            Return _appearance
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            ' Only Flat and ThreeD are accepted. SetBorderStyle is called only on a real change,
            ' so assigning the current value does nothing.
            If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If _appearance <> value Then
                _appearance = value
                SetBorderStyle()
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <DefaultValue(1)> _
    <Localizable(True)> _
    Public Shadows Property BorderStyle As VB6BorderStyleConstants
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As VB6BorderStyleConstants)
            ' Only None and FixedSingle are accepted, and the base border is recomputed only when
            ' the value actually changes.
            If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If _borderStyle <> value Then
                _borderStyle = value
                SetBorderStyle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The bound value is the control's Text; incoming values are converted to String by
    ''' ValueToBoundProperty before assignment.
    ''' </summary>
    Private Property BoundValue As Object Implements IVB6BoundControl.BoundValue
        Get
            Return Text
        End Get
        Set(ByVal value As Object)
            Text = VB6Utils.ValueToBoundProperty(Of String)(value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Columns As Short
        Get
            ' Without MultiColumn this reports 0. Otherwise it divides the client width by
            ' ColumnWidth and rounds with CShort; width 200 with ColumnWidth 66 gives 3.03, read
            ' back as 3.
            If Not MultiColumn Then
                Return 0
            Else
                Return CShort(ClientRectangle.Width / ColumnWidth)
            End If
        End Get
        Set(ByVal value As Short)
            If value = 0 Then
                MultiColumn = False
            Else
                MultiColumn = True
                ' Integer division sizes the columns to the width at this moment: Columns = 3 at
                ' width 200 gives ColumnWidth 66. Later resizing does not recompute it.
                ColumnWidth = ClientRectangle.Width \ value
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Set to True on every selection change in OnSelectedIndexChanged; nothing in this class
    ''' resets it.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged

    <Category("Data")> _
    <DefaultValue("")> _
    Public Property DataField As String Implements IVB6BoundControl.DataField
        Get
            Return _dataField
        End Get
        Set(ByVal value As String)
            ' The incoming name is normalized with FixNullString0 before SetDataField applies the
            ' binding change.
            _dataField = VB6Support.FixNullString0(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created on first read, so the getter never returns Nothing, even after Nothing has
            ' been assigned.
            If _dataFormat Is Nothing Then
                _dataFormat = New VB6StdDataFormat()
            End If
            Return _dataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            _dataFormat = value
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue("")> _
    Public Property DataFormatValues As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return _dataFormatValues
        End Get
        Set(ByVal value As String)
            ' The stored string is whatever SetDataFormatValues returns, not necessarily the value
            ' assigned.
            _dataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property

    <Category("Data")> _
    <DefaultValue("")> _
    Public Shadows Property DataMember As String Implements IVB6BoundControl.DataMember
        Get
            Return _dataMember
        End Get
        Set(ByVal value As String)
            _dataMember = VB6Support.FixNullString0(value)
            ' Both this setter and DataSource pass the current DataSource and DataMember together,
            ' so changing either one re-resolves the binding with the other's present value.
            VB6Utils.SetRealDataSource(Me, RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <Category("Data")> _
    <DefaultValue(GetType(Object), Nothing)> _
    <Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <TypeConverter(GetType(DataSourceConverter))> _
    Public Shadows Property DataSource As Object Implements IVB6BoundControl.DataSource
        Get
            Return _dataSource
        End Get
        Set(ByVal value As Object)
            _dataSource = value
            VB6Utils.SetRealDataSource(Me, RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon

    <DefaultValue(0)> _
    Public Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' _dragMode is not assigned directly here; it is handed to SetDragMode along with the
            ' mouse-move handler used for automatic dragging.
            VB6Utils.SetDragMode(Me, value, _dragMode, New MouseEventHandler(AddressOf Control_MouseMoveDD))
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontBold As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal value As Boolean)
            ' The four style flags are changed through SetVB6FontStyle, while the getters read the
            ' flags straight from the current Font.
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontItalic As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontName As String
        Get
            Return Font.Name
        End Get
        Set(ByVal value As String)
            ' A new Font is built only when the name really changes, keeping the current size and
            ' style.
            If value <> FontName Then
                Font = New Font(value, Font.Size, Font.Style)
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontSize As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal value As Single)
            ' As with FontName, the Font is replaced only on a real change, keeping the current
            ' name and style.
            If value <> FontSize Then
                Font = New Font(Font.Name, value, Font.Style)
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontStrikethru As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontUnderline As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Height As Single Implements IVB6Control.Height
        Get
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Category("Help")> _
    <DefaultValue(0)> _
    <Localizable(True)> _
    Public Property HelpContextID As Integer Implements IVB6Control.HelpContextID

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' As the default property, lst(i) means ItemData(i). An index outside Items throws, and an
    ''' entry that is not a ListBoxItem fails the DirectCast.
    ''' </summary>
    Default Public Property ItemData(ByVal index As Integer) As Integer
        Get
            Return DirectCast(Items(index), ListBoxItem).ItemData
        End Get
        Set(ByVal value As Integer)
            DirectCast(Items(index), ListBoxItem).ItemData = value
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue("")> _
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Property ItemDataValues As String
        Get
            Return _itemDataValues
        End Get
        Set(ByVal value As String)
            ' The decoded array is read as alternating text and data, and each pair is appended to
            ' the existing items. For example, "A","5","B","x" adds A with ItemData 5 and B with
            ' ItemData 0, because CInt fails on "x" and the error is swallowed. An odd trailing
            ' text is still added. NewIndex is cleared at the end, and the getter returns the
            ' stored string rather than re-reading the items.
            _itemDataValues = value
            If value IsNot Nothing Then
                Dim values As String() = Functions.CodeStringToArray(value)
                For i As Integer = 0 To values.Length - 1 Step 2
                    AddItem(values(i))
                    Try
                        ItemData(NewIndex) = CInt(values(i + 1))
                    Catch
                    End Try
                Next
                _newIndex = -1
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Items As CheckedListBox.ObjectCollection
        Get
            Return MyBase.Items
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Left As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Reading an index outside the list returns an empty string instead of raising an error.
    ''' </summary>
    Public Property List(ByVal index As Integer) As String
        Get
            If index >= 0 AndAlso index < MyBase.Items.Count Then
                Return DirectCast(MyBase.Items(index), ListBoxItem).Value
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            ' Writing at ListCount appends through AddItem. An index inside the range replaces the
            ' text and calls RefreshItem, because changing Value does not notify the control. -1
            ' is ignored and anything else raises the array-index error. With three items, List(3)
            ' = "d" appends, while List(5) = "d" raises.
            If index = ListCount Then
                AddItem(value)
            ElseIf index >= 0 AndAlso index < MyBase.Items.Count Then
                DirectCast(MyBase.Items(index), ListBoxItem).Value = value
                RefreshItem(index)
            ElseIf index <> -1 Then
                VB6Errors.InvalidPropertyArrayIndex(Nothing)
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ListCount As Integer
        Get
            Return MyBase.Items.Count
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ListIndex As Integer
        Get
            ' Maps directly to SelectedIndex, so -1 means no selection and setting it raises
            ' OnSelectedIndexChanged as a user selection would.
            Return SelectedIndex
        End Get
        Set(ByVal value As Integer)
            SelectedIndex = value
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property MouseIcon As Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As Icon)
            ' Each cursor setter passes the other property's current value to SetMouseCursor, so
            ' the cursor always reflects the pair; the field is stored after the call.
            VB6Utils.SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    <Browsable(False)> _
    <DefaultValue(0)> _
    Public Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MultiSelect As VBRUN.MultiSelectConstants
        Get
            ' Always reports vbMultiSelectNone, and assignments are ignored.
            Return VBRUN.MultiSelectConstants.vbMultiSelectNone
        End Get
        Set(ByVal value As VBRUN.MultiSelectConstants)
        End Set
    End Property

    Public Shadows Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject As CheckedListBox
        Get
            ' Returns this same instance typed as the base CheckedListBox.
            Return Me
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NewIndex As Integer
        Get
            ' The position of the item most recently placed by AddItem, or by List writing at
            ' ListCount; -1 after Clear, RemoveItem or loading ItemDataValues.
            Return _newIndex
        End Get
    End Property

    <Category("Behavior")> _
    <DefaultValue(0)> _
    <Localizable(True)> _
    Public Property OLEDragMode As VBRUN.OLEDragConstants
        Get
            Return _oleDragMode
        End Get
        Set(ByVal value As VBRUN.OLEDragConstants)
            VB6Utils.SetOLEDragMode(Me, value, _oleDragMode, New MouseEventHandler(AddressOf Control_MouseMove))
        End Set
    End Property

    <Category("Behavior")> _
    <DefaultValue(0)> _
    <Localizable(True)> _
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' Any mode other than vbOLEDropNone turns on AllowDrop, and that is what lets the drag
            ' overrides above receive events at all.
            AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    Private Property RealDataSource As IVB6DataSource Implements IVB6BoundControl.RealDataSource

    <Browsable(True)> _
    <Category("Appearance")> _
    <DefaultValue(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Localizable(True)> _
    Public Shadows Property RightToLeft As Boolean
        Get
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetRightToLeft(Me, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelCount As Integer
        Get
            ' Counts checked items, matching Selected, which reads and writes check state rather
            ' than list selection.
            Return CheckedItems.Count
        End Get
    End Property

    Public Property Selected(ByVal index As Integer) As Boolean
        Get
            ' Reads and writes the check box of the item, not its highlight; an index out of range
            ' throws from the base methods.
            Return GetItemChecked(index)
        End Get
        Set(ByVal value As Boolean)
            SetItemChecked(index, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Style As VBRUN.ListBoxConstants
        Get
            ' Fixed to the checkbox style, since this control always shows check boxes.
            Return VBRUN.ListBoxConstants.vbListBoxCheckbox
        End Get
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Top As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    <Category("Help")> _
    <DefaultValue(0)> _
    <Localizable(True)> _
    Public Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Width As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(ByVal value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property

End Class
