' Presents the Windows Forms ComboBox through a VB6-style surface, with list access by index,
' per-item integers, a NewIndex marker, Style and Locked, data binding, classic and OLE drag-drop,
' and events raised by their VB6 names. Each list entry is a private ListBoxItem that pairs
' display text with an integer, so the list accessors cast entries back to that type. Three
' private flags coordinate reentrant calls: _ignoreChangeEvent mutes Change while list methods or
' ListIndex alter the text, _ignoreClickEvent decides whether the next selection change raises
' Click, and _insideListIndexSetter makes the Text override stand aside during a ListIndex
' assignment. The base class's On... overrides call the base first and then raise the VB6 event
' through VB6EventDispatcher. Text and selection changes set DataChanged, and selection changes
' and Leave push the value to the bound data source.
Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports VBLibrary.Events
Imports System.Security.Permissions

<DefaultEvent("Change"), ToolboxBitmap(GetType(ComboBox)), ToolboxItem(True)>
<VB6Object("VB.ComboBox", DefaultMember:="Text", IgnoreMembers:="List|ItemData", TranslateProperties:="Locked=Locked6")>
Public Class VB6ComboBox
    Inherits ComboBox
    Implements IVB6Control, IVB6BoundControl, IVB6DragDropSource, IClassicDragDrop

#Region "Private fields"

    ''' <summary>
    ''' Set to True by every text change and selection change; the BoundValue setter restores its
    ''' earlier value when assigning the bound value fails.
    ''' </summary>
    Private _DataChanged As Boolean
    Private _DragIcon As Bitmap
    Private _HelpContextID As Integer
    ''' <summary>
    ''' Read before values are pushed back to the data source; this class only writes it through the
    ''' private RealDataSource property.
    ''' </summary>
    Private _RealDataSource As IVB6DataSource
    Private _WhatsThisHelpID As Integer

    ''' <summary>
    ''' The data-binding strings start empty, so their getters return "" rather than Nothing before
    ''' any setter runs.
    ''' </summary>
    Private _dataField As String = ""
    Private _dataFormat As VB6StdDataFormat
    Private _dataFormatValues As String = ""
    Private _dataMember As String = ""
    ' must be an object to avoid recursive calls due to widening conversions
    Private _dataSource As Object

    Private _dragMode As VBRUN.DragModeConstants
    ' to avoid that the change event is raised during a selection
    Private _ignoreChangeEvent As Boolean
    ''' <summary>
    ''' Set by the Text setter and consumed by OnSelectedIndexChanged, which skips Click when it is
    ''' True and then clears it.
    ''' </summary>
    Private _ignoreClickEvent As Boolean
    ' to avoid raising the LostFocus event while the control is being entered
    Private _ignoreLostFocus As Boolean
    ' the ItemData information, as a coded string
    Private _itemDataValues As String = ""
    ''' <summary>
    ''' When True, SetDropDownStyle forces DropDownList whatever _style holds; _style itself stays
    ''' unchanged.
    ''' </summary>
    Private _locked As Boolean
    ''' <summary>
    ''' Kept together with _mousePointer, because each setter passes the other's current value to
    ''' SetMouseCursor.
    ''' </summary>
    Private _mouseIcon As Icon

    Private _mousePointer As VBRUN.MousePointerConstants
    ''' <summary>
    ''' -1 means no item has been added since the last Clear, RemoveItem or ItemDataValues load;
    ''' AddItem stores the position of the item it added.
    ''' </summary>
    Private _newIndex As Integer = -1
    ''' <summary>
    ''' Like _dragMode, this is handed to SetOLEDragMode rather than assigned here.
    ''' </summary>
    Private _oleDragMode As VBRUN.OLEDragConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    ' To detect scroll events
    Private _saveTopIndex As Integer

    ' used to intercept the .ListIndex set call and avoid the standard
    ' control behavior of setting the .Text property
    Private _insideListIndexSetter As Boolean
    ' the type of this combo
    Private _style As VBRUN.ComboBoxConstants

#End Region

#Region "Events implementation"
    ''' <summary>
    ''' These Shadows declarations hide the base events of the same name and give them VB6
    ''' signatures; the overrides below raise them by name through VB6EventDispatcher, not with
    ''' RaiseEvent.
    ''' </summary>
    Public Shadows Event Change As VB6EventHandler
    Public Shadows Event Click As VB6EventHandler
    Public Shadows Event DblClick As VB6EventHandler
    ''' <summary>
    ''' DragDrop and DragOver also serve as the IClassicDragDrop events, so classic drag code
    ''' reaches this control through that interface.
    ''' </summary>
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
    ''' <summary>
    ''' The OLE events have no base-class namesakes, so they need no Shadows.
    ''' </summary>
    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Event OLESetData As VB6OLESetDataEventHandler
    Public Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Shadows Event Scroll As VB6EventHandler
    Public Shadows Event Validate As VB6CancelEventHandler

#End Region

    ''' <summary>
    ''' Wraps the string in a ListBoxItem, so an integer can later be attached through ItemData
    ''' while the list displays the text through ToString.
    ''' </summary>
    Public Overloads Sub AddItem(item As String, Optional index As Integer = -1)
        ' In Dropdownlist style items can always be added
        ' (even when the combobox is locked).
        Dim item2 As New ListBoxItem
        item2.Value = FixNullString(item)
        Try
            ' disable the Change event
            _ignoreChangeEvent = True
            ' A negative index appends, and _newIndex takes the position Items.Add reports; for
            ' example, with three items AddItem("x") gives NewIndex 2.
            If index < 0 Then
                _newIndex = Items.Add(item2)
            Else
                ' Insert throws for an index greater than Items.Count; the Finally still clears
                ' the flag, and _newIndex keeps its old value.
                Items.Insert(index, item2)
                _newIndex = index
            End If
        Finally
            _ignoreChangeEvent = False
        End Try
    End Sub

    ''' <summary>
    ''' Handles Leave, so an edited value reaches the data source when focus moves away, as well as
    ''' on each selection change.
    ''' </summary>
    Private Sub BoundPropertyChanged(sender As Object, e As EventArgs) Handles Me.Leave
        If RealDataSource IsNot Nothing Then
            RealDataSource.UpdateDataSource(Me)
        End If
    End Sub

    ''' <summary>
    ''' Only OnSelectedIndexChanged calls this. TopIndex reads 0 while the list is closed, so a
    ''' saved value of 3 followed by a selection made with the list closed raises one Scroll and
    ''' stores 0.
    ''' </summary>
    Private Sub CheckScroll()
        ' Detect scrolling
        If _saveTopIndex <> TopIndex Then
            ' Keep track of new TopIndex, then raise Scroll
            _saveTopIndex = TopIndex
            VB6EventDispatcher.Raise(Me, "Scroll")
        End If
    End Sub

    ''' <summary>
    ''' Unlike AddItem and RemoveItem, this uses no Try/Finally, so an exception from Items.Clear or
    ''' the Text assignment leaves _ignoreChangeEvent set.
    ''' </summary>
    Public Overloads Sub Clear()
        '-- Disable the Change event
        _ignoreChangeEvent = True
        Items.Clear()
        ' Goes through the Text override below; because the value is "", no Click or Change flags
        ' are touched there before the base text is cleared.
        Me.Text = ""
        _newIndex = -1
        _ignoreChangeEvent = False
    End Sub

    ''' <summary>
    ''' Attached as the MouseMove handler by SetOLEDragMode, so automatic OLE drags start from mouse
    ''' movement.
    ''' </summary>
    Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs)
        ' Handles OLE drag & drop
        CheckAutomaticOLEDrag(Me, OLEDragMode, e)
    End Sub

    ''' <summary>
    ''' Attached by SetDragMode for classic drag-and-drop, in the same way as Control_MouseMove for
    ''' OLE.
    ''' </summary>
    Private Sub Control_MouseMoveDD(sender As Object, e As MouseEventArgs)
        ' Handles classic DragDrop
        CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' The VB6 enum is passed on as an Integer; vbBeginDrag is used when the caller omits the
    ''' action.
    ''' </summary>
    Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        StartDragDrop(Me, CInt(action))
    End Sub

    Private Sub IVB6DragDropSource_OLECompleteDrag(ByRef effects As Integer) Implements IVB6DragDropSource.OLECompleteDrag
        ' Any other effects value leaves the dragged text in place.
        If effects = 2 Then
            ' remove the text when the dnd has been successfully completed
            Me.SelectedText = ""
        End If
    End Sub

    Private Sub IVB6DragDropSource_OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean) Implements IVB6DragDropSource.OLEGiveFeedback
        ProcessOLEGiveFeedback(effects, defaultCursors)
    End Sub

    Private Sub IVB6DragDropSource_OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer) Implements IVB6DragDropSource.OLEStart
        ' A drag offers data only when some text is selected; otherwise effects is left as the
        ' caller passed it.
        If Me.SelectedText.Length > 0 Then
            data.SetData(Me.SelectedText, VBRUN.ClipBoardConstants.vbCFText)
            effects = DragDropEffects.Copy Or DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' Omitted arguments arrive as Single.MinValue, and VB6Utils.Move receives all four values
    ''' unchanged.
    ''' </summary>
    Public Sub Move(left As Single,
                    Optional top As Single = Single.MinValue, Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    Public Sub OLEDrag() Implements IVB6DragDropSource.OLEDrag
        StartOLEDragDrop(CType(Me, IVB6Control), Nothing)
    End Sub

    ''' <summary>
    ''' Each drag override runs the base handler first, so .NET DragDrop subscribers see the event
    ''' before the VB6 processing.
    ''' </summary>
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
        ' OnDragLeave gets no DragEventArgs, so one is built with CreateDragEventArgs to share the
        ' DragOver path with the vbLeave state.
        ProcessDragOver(CreateDragEventArgs(), VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDropDown(e As EventArgs)
        MyBase.OnDropDown(e)
        VB6EventDispatcher.Raise(Me, "DropDown")
    End Sub

    Protected Overrides Sub OnEnter(e As EventArgs)
        ' disable the LostFocus event
        _ignoreLostFocus = True
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
        ' enable also the LostFocus event
        _ignoreLostFocus = False
    End Sub


    ''' <summary>
    ''' Falls back to the base help handling only when ShowHelp reports that it did not handle the
    ''' request.
    ''' </summary>
    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        If Not VB6Utils.ShowHelp(Me, App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        ' Key and mouse events are dispatched after the base handler with the same event args.
        DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnLeave(e As EventArgs)
        ' enable the LostFocus event
        _ignoreLostFocus = False
        MyBase.OnLeave(e)
    End Sub

    ''' <summary>
    ''' A suppressed LostFocus also clears the flag, so only one notification is swallowed.
    ''' </summary>
    Protected Overrides Sub OnLostFocus(e As EventArgs)
        MyBase.OnLostFocus(e)
        If _ignoreLostFocus Then
            _ignoreLostFocus = False
        Else
            VB6EventDispatcher.Raise(Me, "LostFocus")
        End If
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    ''' <summary>
    ''' Click and Change are separated here: Change is muted during the base call, and Click is then
    ''' raised unless the Text setter asked to skip it.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        ' this event is raised *after* the text is changed, so we must disable
        ' the Change event here too (but we still raise the Click event)
        _ignoreChangeEvent = True
        MyBase.OnSelectedIndexChanged(e)
        _ignoreChangeEvent = False
        If Not _ignoreClickEvent Then
            VB6EventDispatcher.Raise(Me, "Click")
        End If
        ' Cleared unconditionally, so a request to skip Click applies to one selection change at
        ' most.
        _ignoreClickEvent = False
        ' Automatically check for scroll events
        CheckScroll()

        ' remember to change data source
        DataChanged = True
        ' change in real time the data source
        If RealDataSource IsNot Nothing Then
            RealDataSource.UpdateDataSource(Me)
        End If
    End Sub

    ''' <summary>
    ''' DataChanged is set even when Change is muted, so text set by code still counts as a pending
    ''' data change.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)

        ' remember to change data source
        DataChanged = True

        ' don't raise the Change event in dropdownlist style, this prevents
        ' text change when the user presses a letter of the combobox
        If Not _ignoreChangeEvent AndAlso Me.Style <> VBRUN.ComboBoxConstants.vbComboDropdownList Then
            ' Style returns the _style field, so a combo made DropDownList only by Locked still
            ' raises Change.
            VB6EventDispatcher.Raise(Me, "Change")
        End If
        ' in any case, restore our internal flag
        _ignoreChangeEvent = False
    End Sub

    Protected Overrides Sub OnValidating(e As CancelEventArgs)
        ' DispatchValidate receives the same CancelEventArgs, so a VB6 Validate handler can cancel
        ' leaving the control.
        MyBase.OnValidating(e)
        ' manage the Validate modal event
        DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' Widening conversions to and from VB6Variant let the control pass where VB6 code expects a
    ''' Variant.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(obj As VB6ComboBox) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Overloads Shared Widening Operator CType(var As VB6Variant) As VB6ComboBox
        Return VB6Variant.ConvertToType(Of VB6ComboBox)(var)
    End Operator

    Private Sub ProcessDragDrop(e As DragEventArgs)
        ' In design mode drops are ignored; at run time OLEDropMode chooses between the built-in
        ' text insert and the OLEDragDrop event.
        If Not IsDesignMode Then
            ' take into account the target's OLEDropMode property
            If OLEDropMode = VBRUN.OLEDropConstants.vbOLEDropAutomatic Then
                ' automatic drag: insert text dropped into a text box
                If e.Data.GetDataPresent(System.Windows.Forms.DataFormats.Text, True) Then
                    ' Assigning SelectedText replaces the current selection, or inserts at the
                    ' caret when nothing is selected.
                    Me.SelectedText = CStr(e.Data.GetData(System.Windows.Forms.DataFormats.Text, True))
                End If
            Else
                ' OLEDropManual case: let the user do the job
                DispatchOLEDragDropEvent(Me, e)
            End If
        End If
    End Sub

    Private Sub ProcessDragOver(e As DragEventArgs, state As VBRUN.DragOverConstants)
        ' Text is the only data format passed to the shared drag-over logic, matching what
        ' ProcessDragDrop inserts.
        ProcessOLEDragOver(Me, OLEDropMode, DataFormats.Text, e, state)
    End Sub

    ''' <summary>
    ''' Removing an item may change the text, so Change is muted for the duration.
    ''' </summary>
    Public Sub RemoveItem(index As Integer)
        Try
            ' deny the Change event
            _ignoreChangeEvent = True
            Items.RemoveAt(index)
        Finally
            _ignoreChangeEvent = False
        End Try
        ' Reached only when RemoveAt succeeds; an out-of-range index throws and leaves NewIndex
        ' unchanged.
        _newIndex = -1
    End Sub

    ''' <summary>
    ''' Both the Locked and Style setters call this, so DropDownStyle always reflects the pair; for
    ''' example, Style vbComboSimple with Locked True gives DropDownList, and unlocking restores
    ''' Simple.
    ''' </summary>
    Private Sub SetDropDownStyle()
        If Locked Then
            Me.DropDownStyle = ComboBoxStyle.DropDownList
            Exit Sub
        End If

        Select Case Style
            Case VBRUN.ComboBoxConstants.vbComboDropdown
                Me.DropDownStyle = ComboBoxStyle.DropDown
            Case VBRUN.ComboBoxConstants.vbComboSimple
                Me.DropDownStyle = ComboBoxStyle.Simple
            Case VBRUN.ComboBoxConstants.vbComboDropdownList
                Me.DropDownStyle = ComboBoxStyle.DropDownList
            Case Else
                ' Other values are not possible, but let's stay on the safe side
                VB6Errors.InvalidPropertyValue(Nothing)
        End Select
    End Sub

    Public Overloads Sub SetFocus()
        ' After Focus, SelectAll selects the whole text, so typing replaces it.
        Me.Focus()
        ' Select all contents
        Me.SelectAll()
    End Sub

    Public Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' Expects every entry to be a ListBoxItem, as AddItem and List create them, since the loop
    ''' casts each item.
    ''' </summary>
    Private Function ValueIsInList(value As String) As Boolean
        ' search this value in the value portion of item in the list
        For Each item As ListBoxItem In MyBase.Items
            ' The comparison ignores case, so "apple" matches an item "Apple".
            If String.Compare(item.Value, value, True) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Overloads Sub ZOrder(Optional position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub

#Region "VB6 Properties and Methods"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Appearance As VB6AppearanceConstants
        Get
            ' Any FlatStyle other than Flat, such as Popup or System, reads back as ThreeD.
            Return If(Me.FlatStyle = Windows.Forms.FlatStyle.Flat, VB6AppearanceConstants.Flat, VB6AppearanceConstants.ThreeD)
        End Get
        Set(value As VB6AppearanceConstants)
            Select Case value
                Case VB6AppearanceConstants.Flat
                    Me.FlatStyle = Windows.Forms.FlatStyle.Flat
                Case VB6AppearanceConstants.ThreeD
                    Me.FlatStyle = Windows.Forms.FlatStyle.Standard
                Case Else
                    ' Other values are not possible, but let's stay on the safe side
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The binding layer reads and writes the control's Text through this property; the setter
    ''' converts the value with ValueToBoundProperty(Of String).
    ''' </summary>
    Private Property IVB6BoundControl_BoundValue() As Object Implements IVB6BoundControl.BoundValue
        Get
            Return Me.Text
        End Get
        Set(value As Object)
            Dim oldDataChanged As Boolean = Me.DataChanged
            Try
                Me.Text = ValueToBoundProperty(Of String)(value)
            Catch ex As Exception
                ' if we got an error (for example because we have passed an invalid date
                ' or value to the control) then restore the DataChanged value
                ' so that we don't update the DataSource in the wrong way
                DataChanged = oldDataChanged
                ' The error is shown in a message box and not rethrown, so the caller of the
                ' setter carries on.
                MsgBox6(ex.Message, MsgBoxStyle.Critical, Nothing)
            End Try
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Container As Object Implements IVB6Control.Container
        Get
            ' GetControlContainer supplies the getter's value, and ChangeContainer performs the
            ' move, so setting Container reparents the control.
            Return GetControlContainer(Me)
        End Get
        Set(value As Object)
            ' drop the control in a new container
            ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return _DataChanged
        End Get
        Set(value As Boolean)
            _DataChanged = value
        End Set
    End Property

    <DefaultValue("")>
    <Category("Data")>
    Public Property DataField As String Implements IVB6BoundControl.DataField
        Get
            Return _dataField
        End Get
        Set(value As String)
            ' make this a zero-length string if null is passed
            _dataField = VB6Support.FixNullString0(value)
            ' SetDataField runs after the field is stored, so it sees the new name.
            SetDataField(Me)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created on first read, so the getter never returns Nothing unless Nothing was
            ' assigned through the setter.
            If _dataFormat Is Nothing Then
                _dataFormat = New VB6StdDataFormat()
            End If
            Return _dataFormat
        End Get
        Set(value As VB6StdDataFormat)
            _dataFormat = value
        End Set
    End Property

    <Browsable(False), DefaultValue("")>
    Public Property DataFormatValues As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return _dataFormatValues
        End Get
        Set(value As String)
            ' Stores whatever SetDataFormatValues returns, not necessarily the value as passed.
            _dataFormatValues = SetDataFormatValues(Me, value)
        End Set
    End Property

    <Category("Data")>
    <DefaultValue("")>
    Public Property DataMember As String Implements IVB6BoundControl.DataMember
        Get
            Return _dataMember
        End Get
        Set(value As String)
            ' make this a zero-length string if null is passed
            _dataMember = VB6Support.FixNullString0(value)
            ' Changing DataMember rebinds with the current DataSource and RealDataSource.
            SetRealDataSource(Me, Me.RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property

    <Category("Data")>
    <TypeConverter(GetType(DataSourceConverter))>
    <Editor(GetType(DataSourceEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <DefaultValue(GetType(Object), Nothing)>
    Public Overloads Property DataSource As Object Implements IVB6BoundControl.DataSource
        Get
            Return _dataSource
        End Get
        Set(value As Object)
            ' The value is stored first, so SetRealDataSource reads the new DataSource through the
            ' property.
            _dataSource = value
            ' this triggers a binding
            SetRealDataSource(Me, Me.RealDataSource, Me.DataSource, Me.DataMember)
        End Set
    End Property

    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1), DefaultValue(GetType(Icon), Nothing)>
    Public Overloads Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            Return _DragIcon
        End Get
        Set(value As Bitmap)
            _DragIcon = value
        End Set
    End Property

    <DefaultValue(VBRUN.DragModeConstants.vbManual)>
    Public Overloads Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(value As VBRUN.DragModeConstants)
            ' _dragMode is passed along with the new value instead of being assigned here,
            ' together with the handler that starts a classic drag on mouse move.
            SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontBold() As Boolean
        Get
            Return Me.Font.Bold
        End Get
        Set(value As Boolean)
            ' Bold, italic, strikethrough and underline all go through SetVB6FontStyle, which
            ' takes the style flag and the on/off value.
            SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontItalic() As Boolean
        Get
            Return Me.Font.Italic
        End Get
        Set(value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontName() As String
        Get
            Return Me.Font.Name
        End Get
        Set(value As String)
            ' A new Font is built only when the name differs, keeping the current size and style.
            If value <> Me.FontName Then
                Me.Font = New Font(value, Me.Font.Size, Me.Font.Style)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontSize() As Single
        Get
            Return Me.Font.Size
        End Get
        Set(value As Single)
            ' Same pattern as FontName: the size changes only when it differs, keeping the name
            ' and style.
            If value <> Me.FontSize Then
                Me.Font = New Font(Me.Font.Name, value, Me.Font.Style)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontStrikethru() As Boolean
        Get
            Return Me.Font.Strikeout
        End Get
        Set(value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property FontUnderline() As Boolean
        Get
            Return Me.Font.Underline
        End Get
        Set(value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Height As Single Implements IVB6Control.Height
        Get
            ' Position and size go through VB6Utils getters and setters as Single rather than the
            ' base Integer properties.
            Return VB6Utils.GetHeight(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetHeight(Me, value)
        End Set
    End Property

    <Category("Help")>
    <Localizable(True)>
    <DefaultValue(0)>
    Public Overloads Property HelpContextID As Integer Implements IVB6Control.HelpContextID
        Get
            Return _HelpContextID
        End Get
        Set(value As Integer)
            _HelpContextID = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
        Get
            ' hWnd is an Integer obtained from GetControlHandle, not the IntPtr Handle.
            Return GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Control.Index
        Get
            Return GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False), DefaultValue(""), EditorBrowsable(EditorBrowsableState.Advanced)>
    Public Property ItemDataValues As String
        Get
            Return _itemDataValues
        End Get
        Set(value As String)
            ' this property stores ALL the ItemData information
            ' and simulates a real ListBox
            _itemDataValues = value
            ' Each loaded pair goes through AddItem, so the list is appended to, not replaced, and
            ' a Nothing value stores Nothing and adds nothing.
            If value IsNot Nothing Then
                Dim arr() As String = CodeStringToArray(value)
                ' The decoded array is read in pairs, text then integer; for example, four
                ' elements give two items, with ItemData(0) from element 1 and ItemData(1) from
                ' element 3.
                For i As Int32 = 0 To arr.Length - 1 Step 2
                    ' add the item value in the supposed index
                    Me.AddItem(arr(i))
                    ' set the ItemData property correctly
                    Try
                        ' If the integer is missing (an odd-length array) or CInt fails, the item
                        ' stays in the list with ItemData 0, and the loop goes on.
                        Me.ItemData(Me.NewIndex) = CInt(arr(i + 1))
                    Catch
                    End Try
                Next
                ' reset the NewIndex property
                _newIndex = -1
            End If
        End Set
    End Property

    ''' <summary>
    ''' As the default member with a parameter, combo(2) reads the integer attached to the third
    ''' item; a bad index throws from Items.
    ''' </summary>
    Default Public Overloads Property ItemData(index As Int32) As Int32
        Get
            Return CType(MyBase.Items(index), ListBoxItem).ItemData
        End Get
        Set(value As Int32)
            CType(MyBase.Items(index), ListBoxItem).ItemData = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the same base collection, but the attributes keep it out of the property grid and
    ''' out of designer serialization.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Items As System.Windows.Forms.ComboBox.ObjectCollection
        Get
            Return MyBase.Items
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Left As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetLeft(Me, value)
        End Set
    End Property

    Public Overloads Property List(index As Integer) As String
        Get
            ' An out-of-range index returns "" instead of throwing, including -1 on an empty list.
            If index >= 0 AndAlso index < MyBase.Items.Count Then
                Return CType(MyBase.Items(index), ListBoxItem).Value
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            Try
                _ignoreChangeEvent = True
                ' Appending is checked first, so on an empty list List(0) adds an item; with three
                ' items, List(3) appends, List(1) replaces, List(-1) does nothing and List(5)
                ' raises the index error.
                If index = Me.ListCount Then
                    ' Same as .AddItem, with Index = -1
                    AddItem(value)
                ElseIf index >= 0 AndAlso index < MyBase.Items.Count Then
                    CType(MyBase.Items(index), ListBoxItem).Value = value
                    ' RefreshItem redraws the entry, because changing Value inside the ListBoxItem
                    ' is not seen by the collection.
                    MyBase.RefreshItem(index)
                ElseIf index <> -1 Then
                    ' Index is out of bounds
                    VB6Errors.InvalidPropertyArrayIndex(Nothing)
                End If
            Finally
                _ignoreChangeEvent = False
            End Try
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ListCount As Integer
        Get
            Return Me.Items.Count
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property ListIndex As Int32
        Get
            Return MyBase.SelectedIndex
        End Get
        Set(value As Int32)
            Try
                _insideListIndexSetter = True
                ' always disable the Change event
                _ignoreChangeEvent = True

                ' While _insideListIndexSetter is True, the Text override skips everything, so the
                ' base class's attempt to set Text does not run VB6 logic or raise Change; -1
                ' clears the selection.
                MyBase.SelectedIndex = value
                ' in dropdownlist style the Text property is readonly, so
                ' we have to manually assign its value when the .ListIndex
                ' property is changed.
                If Not Me.Visible AndAlso MyBase.SelectedItem IsNot Nothing Then
                    MyBase.Text = VB6Support.FixNullString0(MyBase.SelectedItem)
                ElseIf Not Me.Visible Then
                    MyBase.Text = ""
                End If
            Finally
                ' Both flags are cleared in Finally, so an out-of-range index, which throws from
                ' SelectedIndex, does not leave Text muted.
                _ignoreChangeEvent = False
                _insideListIndexSetter = False
            End Try
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Locked As Boolean
        Get
            Return _locked
        End Get
        Set(value As Boolean)
            ' The value is stored before SetDropDownStyle reads Locked.
            _locked = value
            ' force reconstruction of the control, whenever needed
            SetDropDownStyle()
        End Set
    End Property

    ''' <summary>
    ''' Locked6 is the designer-visible alias; Locked itself is hidden from the property grid.
    ''' </summary>
    <Localizable(True)>
    <Category("Behavior")>
    <RefreshProperties(RefreshProperties.All)>
    <DefaultValue(False)>
    Public Property Locked6 As Boolean
        Get
            Return Me.Locked
        End Get
        Set(value As Boolean)
            Me.Locked = value
        End Set
    End Property

    <DefaultValue(GetType(Icon), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <Browsable(False)>
    Public Property MouseIcon As Icon
        Get
            Return _mouseIcon
        End Get
        Set(value As Icon)
            ' SetMouseCursor receives the new icon with the current pointer before the field is
            ' updated.
            SetMouseCursor(Me, _mousePointer, value)
            _mouseIcon = value
        End Set
    End Property

    <DefaultValue(VBRUN.MousePointerConstants.vbDefault)>
    <Browsable(False)>
    Public Property MousePointer As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(value As VBRUN.MousePointerConstants)
            ' Likewise, the new pointer is applied with the current icon, then stored.
            SetMouseCursor(Me, value, _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    Public Shadows Property Name As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NetObject As System.Windows.Forms.ComboBox
        Get
            Return Me
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property NewIndex As Integer
        Get
            Return _newIndex
        End Get
    End Property

    <Localizable(True)>
    <Category("Behavior")>
    <DefaultValue(VBRUN.OLEDragConstants.vbOLEDragManual)>
    Public Overloads Property OLEDragMode As VBRUN.OLEDragConstants
        Get
            Return _oleDragMode
        End Get
        Set(value As VBRUN.OLEDragConstants)
            SetOLEDragMode(Me, value, _oleDragMode, AddressOf Control_MouseMove)
        End Set
    End Property

    <Localizable(True)>
    <Category("Behavior")>
    <DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone)>
    Public Overloads Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' Any mode other than vbOLEDropNone enables AllowDrop, so automatic and manual drops
            ' both reach OnDragDrop.
            MyBase.AllowDrop = (value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Parent As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return _RealDataSource
        End Get
        Set(value As IVB6DataSource)
            _RealDataSource = value
        End Set
    End Property

    <Browsable(True), Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.[Visible])>
    <Localizable(True)>
    <DefaultValue(False)>
    Public Overloads Property RightToLeft As Boolean
        Get
            ' A Boolean is exposed instead of the base RightToLeft enum, through GetRightToLeft
            ' and SetRightToLeft.
            Return GetRightToLeft(Me)
        End Get
        Set(value As Boolean)
            SetRightToLeft(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property SelLength As Int32
        Get
            Return MyBase.SelectionLength
        End Get
        Set(value As Int32)
            MyBase.SelectionLength = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property SelStart As Int32
        Get
            Return MyBase.SelectionStart
        End Get
        Set(value As Int32)
            ' Setting the start collapses the selection to an empty one at that position;
            ' SelLength must be set afterwards.
            MyBase.SelectionStart = value
            MyBase.SelectionLength = 0
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property SelText As String
        Get
            Return MyBase.SelectedText
        End Get
        Set(value As String)
            ' Null text is normalised with FixNullString before it replaces the selection.
            MyBase.SelectedText = FixNullString(value)
        End Set
    End Property

    <Category("Appearance")>
    <RefreshProperties(RefreshProperties.All)>
    <DefaultValue(VBRUN.ComboBoxConstants.vbComboDropdown)>
    Public Overloads Property Style As VBRUN.ComboBoxConstants
        Get
            Return _style
        End Get
        Set(value As VBRUN.ComboBoxConstants)
            ' we need to enforce this property, but we can't
            ' assign directly the VB.NET DropDownList property
            _style = value
            ' _style is stored even when Locked keeps DropDownStyle at DropDownList, so unlocking
            ' later applies it.
            SetDropDownStyle()
        End Set
    End Property

    ''' <summary>
    ''' Except during a ListIndex assignment, this setter decides whether a pending Click is kept or
    ''' skipped, mutes the next Change when the new text matches a list item, and then enforces
    ''' DropDownList rules.
    ''' </summary>
    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            ' for ListIndex set call
            If Not _insideListIndexSetter Then
                ' Make this a zero-length string if null is passed
                value = VB6Support.FixNullString0(value)

                ' StackFrame(1) gives the method that called this setter, so only a call from a
                ' method declared on ComboBox itself keeps the Click; for example, Text = "apple"
                ' from user code with "Apple" listed sets _ignoreClickEvent True.
                If value <> "" AndAlso Not IsAnyOf(value, MyBase.Text) AndAlso ValueIsInList(value) Then
                    ' Only if value is different from the current text and it is
                    ' present in the list...
                    ' ...then the Click event must be triggered (if any).
                    ' (In classic VB, this happens even if the user is editing
                    ' the Text - not setting it by code - and it automatically
                    ' selects a matching element in the DropDownList)
                    Dim meth As Reflection.MethodBase = (New StackFrame(1)).GetMethod
                    ' ignore the Click event, unless the change comes from the
                    ' underlying .NET control
                    _ignoreClickEvent = meth Is Nothing OrElse _
                                        Not (meth.DeclaringType Is GetType(ComboBox))
                    ' we must disable the Change event, because it will
                    ' be triggered *after* the Click event
                    _ignoreChangeEvent = True
                ElseIf _ignoreClickEvent AndAlso Me.Style = VBRUN.ComboBoxConstants.vbComboDropdownList Then
                    ' in dropdown list style, don't suppress the next Click event
                    _ignoreClickEvent = False
                End If

                ' The base assignment can raise TextChanged and SelectedIndexChanged, which read
                ' the flags set above.
                MyBase.Text = value

                ' in dropdownlist style, assigning the Text property can cause an error if there's
                ' no matching item (second condition used to avoid triggering another error)
                If Me.Style = VBRUN.ComboBoxConstants.vbComboDropdownList AndAlso Not EqualStrings(MyBase.Text, value) Then
                    VB6Errors.ReadOnlyProperty("'Text' property is readonly")
                End If
            End If
        End Set
    End Property

    ' an item of the list, with its ItemData value
    Private Class ListBoxItem
        ''' <summary>
        ''' Defaults to 0 until set through ItemData or ItemDataValues.
        ''' </summary>
        Public ItemData As Int32
        Public Value As String
        ''' <summary>
        ''' The list shows Value, because the base ComboBox displays ToString for each entry.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Value
        End Function
    End Class
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String Implements IVB6Control.ToolTipText
        Get
            ' Tooltip text is handled by GetTooltip and SetTooltip rather than a field in this
            ' class.
            Return GetTooltip(Me)
        End Get
        Set(value As String)
            SetTooltip(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Top As Single Implements IVB6Control.Top
        Get
            Return VB6Utils.GetTop(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetTop(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TopIndex As Integer
        Get
            ' Reads 0 whenever the list is closed, whatever the real top index is.
            If Not MyBase.DroppedDown Then
                Return 0
            Else
                ' CB_GETTOPINDEX = &H15B
                Dim msg As New Message()
                msg.HWnd = MyBase.Handle
                msg.Msg = &H15B
                ' DefWndProc passes the message straight to the default window procedure and
                ' returns the index in msg.Result.
                MyBase.DefWndProc(msg)
                Return msg.Result.ToInt32()
            End If
        End Get
        Set(value As Integer)
            ' While the list is closed, the assignment is ignored.
            If MyBase.DroppedDown Then
                ' CB_SETTOPINDEX = &H15C
                Dim msg As New Message()
                msg.HWnd = MyBase.Handle
                msg.Msg = &H15C
                msg.WParam = New IntPtr(value)
                MyBase.DefWndProc(msg)
            End If
        End Set
    End Property

    <Category("Help")>
    <Localizable(True)>
    <DefaultValue(0)>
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
            ' Width follows the same VB6Utils pattern as Left, Top and Height.
            Return VB6Utils.GetWidth(Me)
        End Get
        Set(value As Single)
            VB6Utils.SetWidth(Me, value)
        End Set
    End Property


#End Region

End Class
