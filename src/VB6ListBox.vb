' Wraps the WinForms ListBox so it behaves like a classic VB list box. Each entry is a private
' ListBoxItem that pairs its display text with an integer, and AddItem, RemoveItem, List, ItemData
' and ItemDataValues all read and write items through that wrapper. Programmatic changes set the
' shared _ignoreChangeEvent flag, so OnSelectedIndexChanged raises Click and marks DataChanged
' only for changes made by the user. The On* overrides call the base handler first and then
' forward each event by name to VB6EventDispatcher or the Dispatch* helpers. Scroll is detected by
' comparing TopIndex with the value last saved, and bound data is pushed through RealDataSource,
' which the DataSource and DataMember setters resolve.
Imports VBLibrary.Events
Imports VBLibrary.FileReaders.FormReader
Imports System.Text
Imports System.ComponentModel

<DefaultEvent("Click")> _
<ToolboxBitmap(GetType(ListBox))> _
<ToolboxItem(True)> _
<VB6Object("VB.ListBox", DefaultMember := "Text", IgnoreMembers := "Style|List|ItemData")> _
Public Class VB6ListBox
    Inherits ListBox
    Implements IVB6Control
    Implements IVB6BoundControl
    Implements IVB6DragDropSource
    Implements IClassicDragDrop

    ''' <summary>
    ''' Set to True around programmatic item and selection changes. While it is set,
    ''' OnSelectedIndexChanged skips setting DataChanged and raising Click, but it still runs
    ''' CheckScroll and the data-source update.
    ''' </summary>
    Private _ignoreChangeEvent As Boolean
    ''' <summary>
    ''' The TopIndex seen by the last CheckScroll. It starts at 0, so the first scroll away from the
    ''' top item raises Scroll.
    ''' </summary>
    Private _saveTopIndex As Integer
    ''' <summary>
    ''' Position of the item most recently added by AddItem, exposed through NewIndex. Clear,
    ''' RemoveItem and the ItemDataValues loader reset it to -1.
    ''' </summary>
    Private _newIndex As Integer = -1
    ''' <summary>
    ''' These three data fields are not used directly for binding; their setters pass them on to
    ''' SetRealDataSource or SetDataField.
    ''' </summary>
    Private _dataSource As Object
    Private _dataMember As String = ""
    Private _dataField As String = ""
    ''' <summary>
    ''' Kept next to _mousePointer because SetMouseCursor always receives both values together.
    ''' </summary>
    Private _mouseIcon As System.Drawing.Icon
    ''' <summary>
    ''' The item type used for every entry added through AddItem. List and ItemData DirectCast items
    ''' to this type, so an object of another type placed straight into Items makes those members
    ''' throw InvalidCastException.
    ''' </summary>
    Private Class ListBoxItem
        Public ItemData As Integer
        Public Value As String

        ''' <summary>
        ''' The base ListBox draws each item from ToString, so returning Value is what makes the
        ''' text visible and lets RefreshItem show edits.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Value
        End Function
    End Class

    ''' <summary>
    ''' Passing index -1 appends the item; any other index inserts it and shifts later items down.
    ''' Example: with A,B in the list, AddItem("X", 1) gives A,X,B and NewIndex 1. An index greater
    ''' than Count makes Insert throw, and the Finally block still clears the suppression flag.
    ''' </summary>
    Public Sub AddItem(ByVal item As String, Optional ByVal index As Integer = -1)
        Dim it As New ListBoxItem
        it.Value = FixNullString(item)
        Try
            _ignoreChangeEvent = True
            If index < 0 Then
                ' Items.Add returns the position it used, which becomes NewIndex.
                _newIndex = MyBase.Items.Add(it)
            Else
                MyBase.Items.Insert(index, it)
                _newIndex = index
            End If
        Finally
            _ignoreChangeEvent = False
        End Try
    End Sub

    ''' <summary>
    ''' Raises Scroll at most once for each change of TopIndex. It saves the new value first, so
    ''' repeated calls at the same position stay silent. It is called from DefWndProc and after
    ''' every selection change.
    ''' </summary>
    Private Sub CheckScroll()
        If _saveTopIndex <> MyBase.TopIndex Then
            _saveTopIndex = MyBase.TopIndex
            VB6EventDispatcher.Raise(Me, "Scroll")
        End If
    End Sub

    ''' <summary>
    ''' Suppresses Click while the base collection is emptied, then resets NewIndex because no added
    ''' item remains.
    ''' </summary>
    Public Sub Clear()
        _ignoreChangeEvent = True
        MyBase.Items.Clear()
        _newIndex = -1
        _ignoreChangeEvent = False
    End Sub

    ''' <summary>
    ''' Not wired here. The setter of OLEDragMode passes its address to SetOLEDragMode, which
    ''' decides when it is attached.
    ''' </summary>
    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    ''' <summary>
    ''' Passed by the DragMode setter to SetDragMode. The Nothing argument is forwarded to
    ''' CheckAutomaticDrag as it stands.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
        CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Because the base runs first, ordinary .NET GotFocus subscribers are notified before the
    ''' VB-style event is raised. LostFocus below follows the same order.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ''' <summary>
    ''' The getter returns "" for any index outside 0..Count-1 instead of throwing. The setter
    ''' appends when Index equals ListCount (with 3 items, List(3) = "x" adds a fourth), replaces
    ''' the text of an existing item, ignores -1, and passes any other index to
    ''' InvalidPropertyArrayIndex.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property List(ByVal Index As Integer) As String
        Get
            If Index >= 0 AndAlso Index < MyBase.Items.Count Then
                Return DirectCast(MyBase.Items(Index), ListBoxItem).Value
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            Try
                _ignoreChangeEvent = True
                If Index = ListCount Then
                    AddItem(value)
                ElseIf Index >= 0 AndAlso Index < MyBase.Items.Count Then
                    DirectCast(MyBase.Items(Index), ListBoxItem).Value = value
                    ' Changing Value inside the wrapper does not notify the control, so the row
                    ' has to be repainted explicitly.
                    MyBase.RefreshItem(Index)
                ElseIf Index <> -1 Then
                    InvalidPropertyArrayIndex(Nothing)
                End If
            Finally
                _ignoreChangeEvent = False
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The base handles the message first, so TopIndex already reflects any scrolling it caused.
    ''' CheckScroll then compares TopIndex only after the two message codes tested here.
    ''' </summary>
    Protected Overrides Sub DefWndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.DefWndProc(m)
        If m.Msg = &H20 _
            OrElse m.Msg = &H20A Then
            CheckScroll()
        End If
    End Sub

    ''' <summary>
    ''' With no argument the drag action defaults to vbBeginDrag.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        StartDragDrop(Me, action)
    End Sub

    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
    End Sub

    ''' <summary>
    ''' Holding Ctrl reports Copy; otherwise the drag reports Move. The defaultCursors argument is
    ''' left as received.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        If (Control.ModifierKeys And System.Windows.Forms.Keys.Control) <> 0 Then
            effects = CInt(DragDropEffects.Copy)
        Else
            effects = CInt(DragDropEffects.Move)
        End If
    End Sub

    ''' <summary>
    ''' When SelectedIndices has entries, the text is built from every selected item with
    ''' AppendLine, so each line ends in a break. Example: selected "A" and "C" give "A", break,
    ''' "C", break. Otherwise the text is the single SelectedIndex item with no break.
    ''' </summary>
    Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        Dim txt As New StringBuilder
        If Me.SelectedIndices.Count > 0 Then
            For Each itemIndex As Integer In Me.SelectedIndices
                txt.AppendLine(Me.List(itemIndex))
            Next
        Else
            If Me.SelectedIndex >= 0 Then
                txt.Append(Me.List(Me.SelectedIndex))
            End If
        End If
        ' A nonzero Length converts to True. With nothing to drag, data and effects keep the
        ' values they had on entry.
        If txt.Length Then
            data.SetData(txt.ToString, VBRUN.ClipBoardConstants.vbCFText)
            effects = DragDropEffects.Copy Or DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' Omitted arguments arrive as Single.MinValue and are passed to VB6Utils.Move as they are.
    ''' </summary>
    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub OLEDrag() Implements IVB6DragDropSource.OLEDrag
        StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Each drag override lets the base raise its .NET event first and then forwards the event to
    ''' the OLE dispatchers with the matching VB drag state.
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
        ' DragLeave supplies only EventArgs, so an empty DragEventArgs is built to give the
        ' dispatcher the same signature as Enter and Over.
        Dim args As DragEventArgs = CreateDragEventArgs()
        ProcessDragOver(args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' The base HelpRequested handling runs only when VB6Utils.ShowHelp returns False, so help
        ' that the helper has shown is not repeated.
        If Not VB6Utils.ShowHelp(Me, App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Key and mouse overrides all call the base first and then forward the original args, so
        ' VB-style handlers see the same key codes and coordinates.
        DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' Checks that the double-click fell on an item row rather than the empty area below the
        ' last item. The / operator divides as floating point. Example: TopIndex 0, ItemHeight 13
        ' and 3 items; Y=30 gives 2.3 < 3 and raises DblClick, while Y=40 gives 3.08 and raises
        ' nothing.
        If Me.Items.Count > 0 AndAlso (Me.TopIndex + (e.Y / Me.ItemHeight)) < Me.Items.Count Then
            VB6EventDispatcher.Raise(Me, "DblClick")
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order: base event, then Click and DataChanged only for user
    ''' changes, then the scroll check, then the push to the bound source. The last two also run
    ''' while changes are being suppressed.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        If Not _ignoreChangeEvent Then
            Me.DataChanged = True
            VB6EventDispatcher.Raise(Me, "Click")
        End If
        CheckScroll()

        'dodge an exception with the data binding
        If Me.RealDataSource IsNot Nothing Then
            Me.RealDataSource.UpdateDataSource(Me)
        End If
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        ' The same CancelEventArgs is passed on, so a Validate handler can cancel the focus
        ' change.
        DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' Lets the list box be assigned to and read from VB6Variant values without an explicit
    ''' conversion. Both directions go through VB6Variant helpers.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6ListBox) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ListBox
        Return VB6Variant.ConvertToType(Of VB6ListBox)(var)
    End Operator

    Private Sub ProcessDragDrop(ByVal e As DragEventArgs)
        DispatchOLEDragDropEvent(Me, e)
    End Sub

    ''' <summary>
    ''' Funnels Enter, Over and Leave through a single call, so the only difference between them is
    ''' the state value.
    ''' </summary>
    Private Sub ProcessDragOver(ByVal e As DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    ''' <summary>
    ''' An index outside 0..Count-1 makes RemoveAt throw. The flag is still cleared by Finally, but
    ''' NewIndex keeps its old value in that case, because the reset comes after the Try block.
    ''' </summary>
    Public Sub RemoveItem(ByVal index As Integer)
        Try
            Dim prevIndex As Integer
            _ignoreChangeEvent = True
            ' Taken before RemoveAt, because removing the item changes SelectedIndex.
            Dim bit As Boolean = (index = Me.SelectedIndex)
            MyBase.Items.RemoveAt(index)

            'if the deleted item was selected, move to the previous one to match VB6 behaviour
            If bit AndAlso Me.MultiSelect <> VBRUN.MultiSelectConstants.vbMultiSelectNone AndAlso index > 0 Then
                ' Example with MultiSimple and items A,B,C where B is selected: RemoveItem(1)
                ' leaves A,C. Selecting index 0 and setting ListIndex moves the focus to A, and
                ' the next line clears A's selection, so A ends up focused but not selected.
                prevIndex = index - 1
                MyBase.SelectedIndex = prevIndex
                ListIndex = prevIndex
                If Me.Selected(prevIndex) Then Me.Selected(prevIndex) = False
            End If
        Finally
            _ignoreChangeEvent = False
        End Try
        _newIndex = -1
    End Sub

    ''' <summary>
    ''' Folds the two VB properties into the single .NET BorderStyle. A border style of None wins
    ''' whatever the appearance; otherwise Flat maps to FixedSingle and ThreeD maps to Fixed3D.
    ''' </summary>
    Private Sub SetBorderStyle()
        Select Case _borderStyle
            Case VB6BorderStyleConstants.None
                MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
            Case Else
                Select Case _appearance
                    Case VB6AppearanceConstants.Flat
                        MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    Case Else
                        MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                End Select
        End Select
    End Sub

    Public Sub SetFocus()
        ' The Boolean returned by Focus is discarded.
        MyBase.Focus()
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        ShowWhatsThisHelp(Me, App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

#Region "IVB6BoundControl"
    ''' <summary>
    ''' The value exchanged with the data binding is the control's Text. Incoming values are
    ''' converted to String by ValueToBoundProperty.
    ''' </summary>
    Private Property BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            Return Text
        End Get
        Set(ByVal Value As Object)
            Text = ValueToBoundProperty(Of String)(Value)
        End Set
    End Property
#End Region

#Region "Public properties"
    Private _appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    <Category("Appearance"), DefaultValue(VB6AppearanceConstants.ThreeD), Localizable(True)> _
    Public Property Appearance() As VB6AppearanceConstants
        Get
            Return _appearance
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            ' Flat and ThreeD are the only values accepted without a call to InvalidPropertyValue.
            ' The border is rebuilt only when the stored value actually changes.
            If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then
                InvalidPropertyValue(Nothing)
            End If
            If _appearance <> value Then
                _appearance = value
                SetBorderStyle()
            End If
        End Set
    End Property

    Private _borderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
    <Category("Appearance"), DefaultValue(VB6BorderStyleConstants.FixedSingle), Localizable(True)> _
    Public Property BorderStyle() As VB6BorderStyleConstants
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As VB6BorderStyleConstants)
            ' Accepts None and FixedSingle, and shares SetBorderStyle with Appearance, so either
            ' property can change the resulting .NET border.
            If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then
                InvalidPropertyValue(Nothing)
            End If
            If _borderStyle <> value Then
                _borderStyle = value
                SetBorderStyle()
            End If
        End Set
    End Property

#End Region

#Region "Automatic properties (browsables) that return Me.Something"

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Columns() As Integer
        Get
            ' The value is derived from the current width and is not stored. Example: with a
            ' client width of 300, Columns = 3 sets ColumnWidth to 100 and reads back 3; after
            ' widening the control to 400 it reads back 4. Assigning 0 turns off multi-column
            ' layout.
            Return If(MyBase.MultiColumn, MyBase.ClientRectangle.Width \ MyBase.ColumnWidth, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value = 0 Then
                MyBase.MultiColumn = False
            Else
                MyBase.MultiColumn = True
                MyBase.ColumnWidth = MyBase.ClientRectangle.Width \ Value
            End If
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            ' Both accessors delegate to the container helpers, so moving the control to another
            ' parent happens in ChangeContainer.
            Return GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            ChangeContainer(Me, value)
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataChanged() As Boolean Implements IVB6BoundControl.DataChanged

    <Category("Data"), DefaultValue("")> _
    Public Property DataField() As String Implements IVB6BoundControl.DataField
        Get
            Return _dataField
        End Get
        Set(ByVal Value As String)
            ' The field is normalised before SetDataField runs, so SetDataField already sees the
            ' new field name.
            _dataField = FixNullString0(Value)
            SetDataField(Me)
        End Set
    End Property

    Private _dataFormat As VB6StdDataFormat
    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataFormat() As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created on first read, so the getter never returns Nothing. A Nothing assigned
            ' through the setter is replaced by a fresh instance on the next read.
            If _dataFormat Is Nothing Then _dataFormat = New VB6StdDataFormat
            Return _dataFormat
        End Get
        Set(ByVal Value As VB6StdDataFormat)
            _dataFormat = Value
        End Set
    End Property

    Private _dataFormatValues As String = ""
    <Browsable(False), DefaultValue("")> _
    Public Property DataFormatValues() As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return _dataFormatValues
        End Get
        Set(ByVal Value As String)
            ' Stores the string returned by SetDataFormatValues rather than the raw argument.
            _dataFormatValues = SetDataFormatValues(Me, Value)
        End Set
    End Property

    <Category("Data"), DefaultValue("")> _
    Public Property DataMember() As String Implements IVB6BoundControl.DataMember
        Get
            Return _dataMember
        End Get
        Set(ByVal Value As String)
            _dataMember = FixNullString0(Value)
            ' The DataMember and DataSource setters both call SetRealDataSource with the current
            ' values of both properties, so assigning either one re-resolves the binding using the
            ' other's existing value.
            SetRealDataSource(Me, Me.RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Category("Data"), DefaultValue(GetType(Object), Nothing)> _
    <Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(DataSourceConverter))> _
    Public Property DataSource() As Object Implements IVB6BoundControl.DataSource
        Get
            Return _dataSource
        End Get
        Set(ByVal Value As Object)
            _dataSource = Value
            SetRealDataSource(Me, Me.RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property

    <DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As System.Drawing.Bitmap Implements IClassicDragDrop.DragIcon

    Private _dragMode As VBRUN.DragModeConstants = VBRUN.DragModeConstants.vbManual
    <DefaultValue(VBRUN.DragModeConstants.vbManual)> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' _dragMode is passed to SetDragMode together with the mouse-move handler. Nothing
            ' else in this class writes the field.
            SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontBold() As Boolean
        Get
            Return MyBase.Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            ' Each style flag is toggled through SetVB6FontStyle rather than by editing the Font
            ' object directly.
            SetVB6FontStyle(Me, Drawing.FontStyle.Bold, Value)
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontItalic() As Boolean
        Get
            Return MyBase.Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            SetVB6FontStyle(Me, Drawing.FontStyle.Italic, Value)
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal Value As String)
            If Value <> Me.FontName Then
                ' Font properties are read-only, so a new Font is built that keeps the current
                ' size and style. Equal names skip the rebuild.
                MyBase.Font = New Font(Value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal Value As Single)
            If Value <> Me.FontSize Then
                ' A new Font is built only when the size differs, keeping the current name and
                ' style.
                MyBase.Font = New Font(MyBase.Font.Name, Value, MyBase.Font.Style)
            End If
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontStrikethru() As Boolean
        Get
            Return MyBase.Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            SetVB6FontStyle(Me, Drawing.FontStyle.Strikeout, Value)
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontUnderline() As Boolean
        Get
            Return MyBase.Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            SetVB6FontStyle(Me, Drawing.FontStyle.Underline, Value)
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Height() As Single Implements IVB6Control.Height
        Get
            ' Height, Left, Top and Width all go through VB6Utils getters and setters, so the
            ' values are Single and not raw pixel integers.
            Return GetHeight(Me)
        End Get
        Set(ByVal Value As Single)
            SetHeight(Me, Value)
        End Set
    End Property

    Private _HelpContextID As Integer
    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property HelpContextID() As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(ByVal Value As Integer)
            _HelpContextID = Value
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            ' The handle is returned as an Integer from GetControlHandle rather than through
            ' Handle.
            Return GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' As the default property, lb(i) means ItemData(i). Unlike List, it has no range check, so an
    ''' invalid index throws from the Items indexer.
    ''' </summary>
    Default Public Property ItemData(ByVal index As Integer) As Integer
        Get
            Return DirectCast(MyBase.Items(index), ListBoxItem).ItemData
        End Get
        Set(ByVal value As Integer)
            DirectCast(MyBase.Items(index), ListBoxItem).ItemData = value
        End Set
    End Property

    Private _itemDataValues As String = ""
    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Advanced), DefaultValue("")> _
    Public Property ItemDataValues() As String
        Get
            Return _itemDataValues
        End Get
        Set(ByVal value As String)
            ' The string is decoded into alternating text and number pairs, and each pair is
            ' appended after any existing items. Example: an array of Red,1,Blue,2 adds Red with
            ' ItemData 1 and Blue with ItemData 2. A missing or non-numeric number is caught and
            ' leaves ItemData at 0. Nothing adds no items.
            _itemDataValues = value
            If value IsNot Nothing Then
                Dim arr() As String = CodeStringToArray(value)
                For i As Integer = 0 To arr.Length - 1 Step 2
                    AddItem(arr(i))
                    Try
                        Me.ItemData(Me.NewIndex) = CInt(arr(i + 1))
                    Catch
                        'ignore missing values
                    End Try
                Next
                ' Loading the list counts as setup rather than adding items, so NewIndex does not
                ' point at the last item loaded.
                _newIndex = -1
            End If
        End Set
    End Property

    'include the New overload for internal use
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Items() As ListBox.ObjectCollection
        Get
            ' Returns the same collection as the base, hidden from designer serialization.
            Return MyBase.Items
        End Get
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetLeft(Me, Value)
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ListCount() As Integer
        Get
            Return MyBase.Items.Count
        End Get
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ListIndex() As Integer
        Get
            ' In single-select mode, assigning SelectedIndex raises OnSelectedIndexChanged, and
            ' therefore Click unless changes are suppressed. In multi-select modes the value goes
            ' to SetListBoxFocusedIndex through the window handle instead of being assigned to
            ' SelectedIndex.
            Return SelectedIndex
        End Get
        Set(ByVal value As Integer)
            If Me.MultiSelect = VBRUN.MultiSelectConstants.vbMultiSelectNone Then
                SelectedIndex = value
            Else
                SetListBoxFocusedIndex(Me.Handle, value)
            End If
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DefaultValue(GetType(Icon), Nothing)> _
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property MouseIcon() As System.Drawing.Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            ' MouseIcon and MousePointer each call SetMouseCursor with the new value and the other
            ' property's stored value, and only then store their own field.
            SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    Private _mousePointer As VBRUN.MousePointerConstants
    <Browsable(False), DefaultValue(VBRUN.MousePointerConstants.vbDefault)> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property MultiSelect() As VBRUN.MultiSelectConstants
        Get
            ' The base modes None and One both read back as vbMultiSelectNone, and setting
            ' vbMultiSelectNone writes One. A base mode of None therefore does not survive a read
            ' followed by a write.
            Select Case MyBase.SelectionMode
                Case SelectionMode.None, SelectionMode.One
                    Return VBRUN.MultiSelectConstants.vbMultiSelectNone
                Case SelectionMode.MultiSimple
                    Return VBRUN.MultiSelectConstants.vbMultiSelectSimple
                Case SelectionMode.MultiExtended
                    Return VBRUN.MultiSelectConstants.vbMultiSelectExtended
            End Select
        End Get
        Set(ByVal Value As VBRUN.MultiSelectConstants)
            Select Case Value
                Case VBRUN.MultiSelectConstants.vbMultiSelectNone
                    MyBase.SelectionMode = SelectionMode.One
                Case VBRUN.MultiSelectConstants.vbMultiSelectSimple
                    MyBase.SelectionMode = SelectionMode.MultiSimple
                Case VBRUN.MultiSelectConstants.vbMultiSelectExtended
                    MyBase.SelectionMode = SelectionMode.MultiExtended
                Case Else
                    InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NetObject() As ListBox
        Get
            ' Gives code typed against this class access to the members of the base ListBox that
            ' this class shadows.
            Return Me
        End Get
    End Property

    'include the readonly property for internal use
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NewIndex() As Integer
        Get
            ' The value comes from _newIndex, so it is -1 until an AddItem call and again after
            ' Clear, RemoveItem or an ItemDataValues load.
            Return _newIndex
        End Get
    End Property

    Private _oleDragMode As VBRUN.OLEDragConstants
    <Category("Behavior"), DefaultValue(VBRUN.OLEDragConstants.vbOLEDragManual), Localizable(True)> _
    Public Property OLEDragMode() As VBRUN.OLEDragConstants
        Get
            Return _oleDragMode
        End Get
        Set(ByVal value As VBRUN.OLEDragConstants)
            ' Follows the same pattern as DragMode: the field and the mouse-move handler go to
            ' SetOLEDragMode, and only that helper updates _oleDragMode.
            SetOLEDragMode(Me, value, _oleDragMode, AddressOf Control_MouseMove)
        End Set
    End Property

    Private _oleDropMode As VBRUN.OLEDropConstants
    <Category("Behavior"), DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            Me._oleDropMode = value
            ' Any mode other than None turns on AllowDrop, which is what lets the OnDrag*
            ' overrides receive drops at all.
            MyBase.AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return GetControlParent(Me)
        End Get
    End Property

    ''' <summary>
    ''' Read in OnSelectedIndexChanged to push changes to the bound source. It is passed to
    ''' SetRealDataSource whenever DataSource or DataMember changes.
    ''' </summary>
    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(True), Category("Appearance"), DefaultValue(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Localizable(True)> _
    Public Shadows Property RightToLeft As Boolean
        Get
            ' Shadows the base enum property with a Boolean handled by GetRightToLeft and
            ' SetRightToLeft.
            Return GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            SetRightToLeft(Me, value)
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelCount() As Integer
        Get
            Return MyBase.SelectedItems.Count
        End Get
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Selected(ByVal index As Integer) As Boolean
        Get
            ' GetSelected throws for an index outside 0..Count-1.
            Return MyBase.GetSelected(index)
        End Get
        Set(ByVal Value As Boolean)
            'prevent selection changed events
            If Me.Selected(index) <> Value Then
                MyBase.SetSelected(index, Value)
            End If
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Style() As VBRUN.ListBoxConstants
        Get
            ' The value is fixed at vbListBoxStandard; no code in this class changes it.
            Return VBRUN.ListBoxConstants.vbListBoxStandard
        End Get
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
            Return GetTooltip(Me)
        End Get
        Set(ByVal Value As String)
            SetTooltip(Me, Value)
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Top() As Single Implements IVB6Control.Top
        Get
            Return GetTop(Me)
        End Get
        Set(ByVal Value As Single)
            SetTop(Me, Value)
        End Set
    End Property

    Private _WhatsThisHelpID As Integer
    <Category("Help"), DefaultValue(0), Localizable(True)> _
    Public Property WhatsThisHelpID() As Integer Implements IVB6Control.WhatsThisHelpID
        Get
            Return _WhatsThisHelpID
        End Get
        Set(ByVal Value As Integer)
            _WhatsThisHelpID = Value
        End Set
    End Property

    ''' <summary>@VBP2ExcludeFromIDE(True)</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Width() As Single Implements IVB6Control.Width
        Get
            Return GetWidth(Me)
        End Get
        Set(ByVal Value As Single)
            SetWidth(Me, Value)
        End Set
    End Property

#End Region

#Region "Events"
    ''' <summary>
    ''' The string names passed to VB6EventDispatcher.Raise in this class, namely Click, DblClick,
    ''' GotFocus, LostFocus and Scroll, match these declarations. The Shadows declarations replace
    ''' the base events under the same names with VB-style handler types.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler
    Public Shadows Event DblClick As VB6EventHandler

    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

    Public Shadows Event GotFocus As VB6EventHandler

    Public Event ItemCheck As VB6ByrefShortEventHandler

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
    Public Shadows Event Validate As VB6CancelEventHandler
#End Region
End Class
