' Shows the machine's logical drives in a drop-down-list combo box, draws each one with an
' image-list icon and an uppercase label, and offers a VB6-style set of properties and events.
' Refresh drives the whole process: it calls BuildDriveList to fill _driveItemList with DriveItem
' records, copies them into the base Items collection in the same order, and then restores the
' earlier selection through the Drive property. OnDrawItem, Drive and List read _driveItemList by
' the combo box index, so the list and Items must stay in step. The Windows Forms overrides pass
' input, focus, drag, validation and selection notifications to VB6Utils and VB6EventDispatcher,
' which raise the VB6-named events declared at the top. When the list first drops down, its window
' is subclassed so that scroll messages can raise Scroll.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports VBLibrary.VBRUN
Imports System.Drawing
Imports System.Security.Permissions
Imports System.IO
Imports System.Windows.Forms
Imports VBLibrary.Events

<DefaultEvent("Change"), _
ToolBoxBitmap(GetType(ComboBox)), _
ToolboxItem(True), _
VB6Object("VB.DriveListBox", DefaultMember:="Drive", IgnoreMembers:="Appearance")> _
Partial Public Class VB6DriveListBox
    Inherits ComboBox
    Implements IVB6Control
    Implements IClassicDragDrop
    Implements ISupportInitialize

    ''' <summary>
    ''' The overrides below raise Change, Click, DblClick, GotFocus, LostFocus and Scroll by name
    ''' through VB6EventDispatcher.Raise. The key, mouse, drag and Validate events are handed to the
    ''' VB6Utils dispatch helpers along with this control.
    ''' </summary>
    Public Event Change As VB6EventHandler
    Public Event Click As VB6EventHandler
    Public Event DblClick As VB6EventHandler
    ''' <summary>
    ''' Shadows hides the inherited Control event of the same name, so the VB6 signature and the
    ''' IClassicDragDrop implementation use this name.
    ''' </summary>
    Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop
    Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver
    Public Event GotFocus As VB6EventHandler
    Public Shadows Event KeyDown As VB6KeyEventHandler
    Public Shadows Event KeyPress As VB6KeyPressEventHandler
    Public Shadows Event KeyUp As VB6KeyEventHandler
    Public Event LostFocus As VB6EventHandler
    Public Event MouseDown As VB6MouseEventHandler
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


    ''' <summary>
    ''' Holds one entry per drive. Name is the lowercase key that Drive and GetDriveLabel match on,
    ''' Label is the text that OnDrawItem paints and List returns, and ImageIndex selects the
    ''' ImageList1 image.
    ''' </summary>
    Private Class DriveItem
        Public ImageIndex As Integer
        Public Label As String
        Public Name As String

        ''' <summary>
        ''' Returning Name means any text the base ComboBox takes from the item object is the
        ''' lowercase drive name, such as "c:", and not the painted label.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class


    Public Sub New()
        InitializeComponent()

        ' so that no editing of Text is allowed
        MyBase.DropDownStyle = ComboBoxStyle.DropDownList

        ' OnDrawItem only runs under owner drawing. The shadowing DrawMode property below always
        ' reports this value and ignores any value set through it.
        MyBase.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

    End Sub

    ''' <summary>
    ''' Does nothing. The matching EndInit performs the first Refresh, which fills the list at run
    ''' time.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub


    ''' <summary>
    ''' Rebuilds _driveItemList from DriveInfo.GetDrives in the order they are enumerated, without
    ''' touching Items; Refresh copies the list afterwards. The volume label is only read when the
    ''' drive is ready, so a drive with no media gets just its name as its label. For example, a
    ''' ready d: with volume label DATA becomes "D: [DATA]".
    ''' </summary>
    Private Sub BuildDriveList()
        _driveItemList = New List(Of DriveItem)()

        ' Dropping the cache makes GetNetworkDriveLabel query the network mappings again the next
        ' time it is needed, so each rebuild sees current mappings.
        _networkDriveDictionary = Nothing

        For Each _driveInfo As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives()
            Dim _driveItem As New DriveItem
            _driveItemList.Add(_driveItem)

            ' item name is the two-character drive name; a mount point such as "/" is taken whole
            _driveItem.Name = If(_driveInfo.Name Like "?:*", _driveInfo.Name.ToLower.Substring(0, 2), _driveInfo.Name.ToLower)

            ' item label starts as the two-character drive name
            _driveItem.Label = _driveItem.Name.ToUpper
            ' Drive types not listed here, such as Ram or NoRootDirectory, keep the Integer
            ' default of 0 and so share the Removable image.
            Select Case _driveInfo.DriveType
                Case System.IO.DriveType.Unknown, System.IO.DriveType.Fixed
                    _driveItem.ImageIndex = 1
                Case System.IO.DriveType.Removable
                    _driveItem.ImageIndex = 0
                Case System.IO.DriveType.Network
                    _driveItem.ImageIndex = 3
                Case System.IO.DriveType.CDRom
                    _driveItem.ImageIndex = 2
            End Select

            ' the drive's label with drive name (if any) gets appended to item label
            If _driveInfo.IsReady AndAlso _driveInfo.VolumeLabel.Length > 0 Then _
             _driveItem.Label &= Me.GetDriveLabel(_driveItem.Name, _driveInfo)
        Next

    End Sub

    ''' <summary>
    ''' Raises Scroll only when TopIndex differs from the last value seen, so repeated scroll
    ''' messages at the same position raise nothing. Because _saveTopIndex starts at 0, a first
    ''' check at top index 0 raises nothing either.
    ''' </summary>
    Private Sub CheckScroll()
        If _saveTopIndex <> Me.TopIndex Then
            _saveTopIndex = Me.TopIndex
            VB6EventDispatcher.Raise(Me, "Scroll")
        End If
    End Sub

    ''' <summary>
    ''' This handler is passed to VB6Utils.SetDragMode by the DragMode setter. It hands each mouse
    ''' move to VB6Utils.CheckAutomaticDrag with no drag data.
    ''' </summary>
    Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
    End Sub

    ''' <summary>
    ''' Called with no argument, this uses vbBeginDrag.
    ''' </summary>
    Public Overloads Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
        VB6Utils.StartDragDrop(Me, action)
    End Sub

    ''' <summary>
    ''' Fills the drive list only at run time, and only after the designer-generated initialization
    ''' block has set the properties.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        If Not DesignMode Then
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Returns " [label]" with a leading space so callers can append it straight to a drive name,
    ''' or "" when there is no label. For network drives the text comes from GetNetworkDriveLabel
    ''' instead of the volume label. The Drive getter passes only a name, so a DriveInfo is built
    ''' here. Any exception, such as a drive that is not ready or a WMI failure, also yields "".
    ''' </summary>
    Private Function GetDriveLabel(ByVal driveName As String, Optional ByVal drInfo As System.IO.DriveInfo = Nothing) As String
        Try
            ' get DriveInfo from drivename
            If drInfo Is Nothing Then drInfo = New System.IO.DriveInfo(driveName)

            Dim procLabel As String = drInfo.VolumeLabel
            ' This replaces the volume label even when the volume label is empty. BuildDriveList
            ' reaches this point only for non-empty labels, but the Drive getter calls it
            ' unconditionally.
            If drInfo.DriveType = System.IO.DriveType.Network Then procLabel = Me.GetNetworkDriveLabel(drInfo.Name)

            If String.IsNullOrEmpty(procLabel) Then
                Return ""
            Else
                Return String.Format(" [{0}]", procLabel)
            End If

        Catch
            ' we're dealing with a Windows so unpredictable that we don't trust anything
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' On first use after a rebuild, this caches a map from drive letter to lowercase provider name
    ''' by enumerating WMI Win32_LogicalDisk instances through System.Management. Lookups use only
    ''' the first character of driveName, so "z:" and "z:\" look up the same key.
    ''' </summary>
    Private Function GetNetworkDriveLabel(ByVal driveName As String) As String
        ' if the Network Drive Dictionary doesn't exist then build it
        If _networkDriveDictionary Is Nothing Then
            _networkDriveDictionary = New StringDictionary(Of String)

            Using _managementClass As New Management.ManagementClass("Win32_LogicalDisk")
                Using _instances As Management.ManagementObjectCollection = _managementClass.GetInstances
                    For Each _logicalDisk As Management.ManagementBaseObject In _instances
                        ' Only disks with a non-empty ProviderName enter the dictionary, so local
                        ' disks are absent and fall through to "" below.
                        Dim _providerName As String = CStr(_logicalDisk("ProviderName"))
                        If Not String.IsNullOrEmpty(_providerName) Then
                            Dim _name As String = CStr(_logicalDisk("Name")).Substring(0, 1)
                            _networkDriveDictionary.Add(_name, _providerName.ToLower)
                        End If
                    Next
                End Using
            End Using
        End If

        ' get local drive's provider name
        Dim _providerName_String As String = Nothing
        If _networkDriveDictionary.TryGetValue(driveName.Substring(0, 1), _providerName_String) Then
            Return _providerName_String
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Receives every message sent to the subclassed drop-down list window. Only the two message
    ''' codes tested here trigger CheckScroll, and the handler leaves m unchanged in every case.
    ''' </summary>
    Private Sub ListBoxSubclasser_CallBackProc(ByRef m As System.Windows.Forms.Message) Handles _
     ListBoxSubclasser.CallBackProc
        If m.Msg = &H115 OrElse m.Msg = &H20A Then Me.CheckScroll()
    End Sub

    ''' <summary>
    ''' Omitted top, width and height arrive as Single.MinValue and are passed to VB6Utils.Move
    ''' unchanged.
    ''' </summary>
    Public Shadows Sub Move(ByVal left As Single, _
                     Optional ByVal top As Single = Single.MinValue, _
                     Optional ByVal width As Single = Single.MinValue, _
                     Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
        VB6Utils.Move(Me, left, top, width, height)
    End Sub

    ''' <summary>
    ''' Starts an OLE drag with no initial data object.
    ''' </summary>
    Public Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Each drag override lets the base class raise its .NET event first, then sends the VB6 form
    ''' of the event.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        ProcessDragDrop(e)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' A drag leave carries no DragEventArgs, so a blank one is created to fit the shared
        ' dispatch path.
        Dim newE As DragEventArgs = VB6Utils.CreateDragEventArgs()
        ProcessDragOver(newE, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, VBRUN.DragOverConstants.vbOver)
    End Sub

    ''' <summary>
    ''' An index of -1 is drawn when there is no item to paint, and then only the background and
    ''' focus rectangle appear. Otherwise the index reads _driveItemList directly, which relies on
    ''' Refresh adding Items in the same order.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        MyBase.OnDrawItem(e)

        e.DrawBackground()
        e.DrawFocusRectangle()

        If e.Index >= 0 Then
            Dim _driveItem As DriveItem = _driveItemList(e.Index)

            ' compute image coordinates
            Dim x, y As Integer
            x = e.Bounds.Left
            y = e.Bounds.Top

            ' draw image
            Me.ImageList1.Draw(e.Graphics, x, y, _driveItem.ImageIndex)

            ' draw item label
            Using _solidBrush As New System.Drawing.SolidBrush(e.ForeColor)
                ' The label starts just right of the icon. With a 16-pixel-wide image, for
                ' example, it is drawn 16 pixels right of the bounds' left edge. It uses the
                ' control's base Font rather than e.Font.
                e.Graphics.DrawString(_driveItem.Label, MyBase.Font, _solidBrush, x + Me.ImageList1.ImageSize.Width, y)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Runs on every drop-down. SubclassListArea returns early when the list window handle has not
    ''' changed, so repeated drop-downs do not create new subclassers.
    ''' </summary>
    Protected Overrides Sub OnDropDown(ByVal e As System.EventArgs)
        MyBase.OnDropDown(e)

        ' we can safely do this here knowing this method will be executed only
        '  after both window handles have been created
        Me.SubclassListArea()
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' When VB6Utils.ShowHelp reports that it showed nothing, the base handler runs so that
        ' HelpRequested still fires.
        If Not VB6Utils.ShowHelp(Me, App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)

        ' The base override runs first, so .NET handlers see each key before the VB6 KeyDown,
        ' KeyPress and KeyUp dispatch does.
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)

        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)

        VB6Utils.DispatchKeyEvent(Me, "KeyUp", e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)

        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    ''' <summary>
    ''' Change fires only when the index differs from the last one recorded. Since _selectedIndex
    ''' starts at -1, the first selection made by Refresh raises Change, and setting the same index
    ''' twice raises it once. A selection can also scroll the list, so the scroll position is
    ''' checked here too.
    ''' </summary>
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectedIndexChanged(e)

        If Not VB6Utils.IsDesignMode Then
            If _selectedIndex <> Me.SelectedIndex Then
                _selectedIndex = Me.SelectedIndex
                VB6EventDispatcher.Raise(Me, "Change")
            End If

            CheckScroll()
        End If
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)

        ' The CancelEventArgs is passed on, so VB6Utils.DispatchValidate can cancel the Validating
        ' step.
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    ''' <summary>
    ''' Both conversions delegate to VB6Variant, so the control can be stored in and read back from
    ''' VB6Variant values.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6DriveListBox) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DriveListBox)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DriveListBox
        Return VB6Variant.ConvertToType(Of VB6DriveListBox)(var)
    End Operator

    Private Sub ProcessDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub

    Private Sub ProcessDragOver(ByVal e As System.Windows.Forms.DragEventArgs, ByVal state As VBRUN.DragOverConstants)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
    End Sub

    ''' <summary>
    ''' The current Drive must be read before BuildDriveList, because the getter indexes
    ''' _driveItemList by SelectedIndex. The getter returns something like "c: [DATA]", and the
    ''' setter keeps only "c:", so the label suffix is harmless. Items are removed from the end so
    ''' that the remaining indexes never shift.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()

        If Not Me.DesignMode Then
            ' remember current drive so we get back to it
            Dim _driveName As String = Me.Drive

            ' iterate over logical drives
            Me.BuildDriveList()

            ' populate the items collection; emptied item by item, as Mono's Items.Clear calls
            ' Refresh again
            For i As Integer = MyBase.Items.Count - 1 To 0 Step -1
                MyBase.Items.RemoveAt(i)
            Next
            For Each _driveItem As DriveItem In _driveItemList
                ' Items are added in _driveItemList order, so index i means the same drive to
                ' Items, OnDrawItem, Drive and List.
                MyBase.Items.Add(_driveItem)
            Next

            Try
                ' get back to current drive
                Me.Drive = _driveName
            Catch
                ' this is what VB6 does...
                Me.Drive = ""
            End Try

            ' When the restored name matched nothing, for example because the drive has
            ' disappeared, the first drive becomes selected.
            If Me.SelectedIndex < 0 Then
                Me.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wraps Focus and discards its Boolean result.
    ''' </summary>
    Public Overloads Sub SetFocus()
        MyBase.Focus()
    End Sub

    Public Overloads Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
        VB6Utils.ShowWhatsThisHelp(Me, App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    ''' <summary>
    ''' Keeps at most one WindowSubclasser, tied to the combo box's list window. When the handle
    ''' changes, the old subclasser is disposed. A zero handle gets no new subclasser.
    ''' </summary>
    Private Sub SubclassListArea()
        Dim _dropDownHandle As IntPtr = APIWrappers.GetComboBoxListAreaHandle(Me.Handle)

        ' if the subclasser is already locked onto the DropDown listbox, then we are done
        If Not (Me.ListBoxSubclasser Is Nothing) AndAlso Me.ListBoxSubclasser.Handle.Equals(_dropDownHandle) Then Return

        ' so if the subclasser is locked onto some other listbox, release him
        If Not (Me.ListBoxSubclasser Is Nothing) Then Me.ListBoxSubclasser.Dispose()

        ' and then lock him onto the new handle, if it's valid
        If Not _dropDownHandle.Equals(IntPtr.Zero) Then
            ' Because the field is declared WithEvents, assigning a new instance reconnects the
            ' CallBackProc handler automatically.
            Me.ListBoxSubclasser = New WindowSubclasser(_dropDownHandle)
        End If
    End Sub

    ''' <summary>
    ''' A position of 0 is passed when the caller omits it. The actual reordering is done by
    ''' VB6Utils.ZOrder.
    ''' </summary>
    Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
        VB6Utils.ZOrder(Me, position)
    End Sub


#Region "VB6-specific properties"

    ''' <summary>
    ''' The value is only stored. Nothing in this class reads it, and the VB6Object attribute lists
    ''' it under IgnoreMembers.
    ''' </summary>
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Appearance() As VB6AppearanceConstants
        Get
            Return _Appearance
        End Get
        Set(ByVal Value As VB6AppearanceConstants)
            _Appearance = Value
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Container() As Object Implements IVB6Control.Container
        Get
            ' Both the getter and the setter delegate to VB6Utils, so this control stores no
            ' container of its own.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal Value As Object)
            VB6Utils.ChangeContainer(Me, Value)
        End Set
    End Property

    <DefaultValue(GetType(Icon), Nothing), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property DragIcon() As Bitmap Implements IClassicDragDrop.DragIcon
        Get
            ' The value is stored as given for IClassicDragDrop; this class does not read it
            ' anywhere else.
            Return _DragIcon
        End Get
        Set(ByVal Value As Bitmap)
            _DragIcon = Value
        End Set
    End Property

    <DefaultValue(VBRUN.DragModeConstants.vbManual)> _
    Public Property DragMode() As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
        Get
            Return _dragMode
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' This setter does not assign _dragMode itself. It hands the new value, the current
            ' field and the mouse-move handler to VB6Utils.SetDragMode.
            VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
        End Set
    End Property

    ''' <summary>
    ''' Always reports OwnerDrawFixed and ignores any value set through it, so OnDrawItem keeps
    ''' running.
    ''' </summary>
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property DrawMode() As System.Windows.Forms.DrawMode
        Get
            Return System.Windows.Forms.DrawMode.OwnerDrawFixed
        End Get
        Set(ByVal value As System.Windows.Forms.DrawMode)
            ' do nothing here
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Drive() As String
        Get
            ' With no selection this returns "". Otherwise it returns the lowercase name plus any
            ' label suffix, for example "c: [DATA]". Each read calls GetDriveLabel, which may
            ' query WMI for a network drive.
            If Me.SelectedIndex < 0 Then
                Return ""
            Else
                Dim _name As String = _driveItemList(Me.SelectedIndex).Name
                Return _name & Me.GetDriveLabel(_name)
            End If
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                ' An empty value falls back to the directory of the assembly that called this
                ' setter. For example, "C:\App\bin" becomes "c:" further down.
                value = Path.GetDirectoryName(System.Reflection.Assembly.GetCallingAssembly().Location)
            End If

            ' just match the first 2 characters, just in case some funnily formatted string slipped in...

            value = value.ToLower
            ' Example: "D:\Folder" becomes "d:". A one-character mount name such as "/" is
            ' compared whole.
            If value.Length > 2 Then value = value.Substring(0, 2)

            ' Searches linearly for an exact name match. When nothing matches, the selection is
            ' left unchanged.
            For _index As Integer = 0 To _driveItemList.Count - 1
                If _driveItemList(_index).Name = value Then
                    Me.SelectedIndex = _index
                    Return
                End If
            Next

            ' VB6 ListBoxes raise no error here
        End Set
    End Property

    ''' <summary>
    ''' Always reports DropDownList and ignores any value set through it, so the text cannot be
    ''' edited.
    ''' </summary>
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows Property DropDownStyle() As System.Windows.Forms.ComboBoxStyle
        Get
            Return ComboBoxStyle.DropDownList
        End Get
        Set(ByVal value As System.Windows.Forms.ComboBoxStyle)
            ' do nothing here
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            ' Each of the four style flags is read from the current Font and written through
            ' VB6Utils.SetVB6FontStyle.
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontName() As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal Value As String)
            ' A new Font is built only when the value actually changes. Size and style are kept;
            ' FontSize below works the same way, keeping name and style.
            If Value <> Me.FontName Then
                MyBase.Font = New Font(Value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property FontSize() As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal Value As Single)
            If Value <> Me.FontSize Then
                MyBase.Font = New Font(MyBase.Font.Name, Value, MyBase.Font.Style)
            End If
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Height() As Single Implements IVB6Control.Height
        Get
            ' Height, Left, Top and Width convert through VB6Utils using the control's own type as
            ' the generic argument.
            Return VB6Utils.GetHeight(Of VB6DriveListBox)(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetHeight(Of VB6DriveListBox)(Me, Value)
        End Set
    End Property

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

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property hWnd() As Integer Implements IVB6Control.hWnd
        Get
            Return VB6Utils.GetControlHandle(Me)
        End Get
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Control.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>
    ''' Always returns Nothing. Code in this class reaches the real collection through MyBase.Items.
    ''' </summary>
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Shadows ReadOnly Property Items() As ComboBox.ObjectCollection
        Get
            ' do nothing here
            Return Nothing
        End Get
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Left() As Single Implements IVB6Control.Left
        Get
            Return VB6Utils.GetLeft(Of VB6DriveListBox)(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetLeft(Of VB6DriveListBox)(Me, Value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Default Public ReadOnly Property List(ByVal index As Integer) As String
        Get
            ' Returns the painted label at the given index, such as "D: [DATA]". An index outside
            ' _driveItemList throws from List(Of T).
            Return _driveItemList(index).Label
        End Get
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ListCount() As Integer
        Get
            ' After a Refresh, this count equals the number of entries in _driveItemList.
            Return MyBase.Items.Count
        End Get
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ListIndex() As Integer
        Get
            Return Me.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            Me.SelectedIndex = value
        End Set
    End Property

    <Browsable(False), _
     DefaultValue(GetType(Icon), Nothing), _
     VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Shadows Property MouseIcon() As Icon
        Get
            Return _mouseIcon
        End Get
        Set(ByVal Value As Icon)
            ' MouseIcon and MousePointer each apply the cursor using the other's stored value, so
            ' the two settings always combine.
            VB6Utils.SetMouseCursor(Me, CInt(_mousePointer), Value)
            _mouseIcon = Value
        End Set
    End Property

    <Browsable(False), _
     DefaultValue(VBRUN.MousePointerConstants.vbDefault)> _
    Public Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return _mousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            VB6Utils.SetMouseCursor(Me, CInt(value), _mouseIcon)
            _mousePointer = value
        End Set
    End Property

    Public Shadows Property Name() As String Implements IVB6Control.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    <Category("Behavior"), _
     DefaultValue(VBRUN.OLEDropConstants.vbOLEDropNone), _
     Localizable(True)> _
    Public Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return _oleDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            _oleDropMode = value
            ' AllowDrop follows CBool of the mode, so any mode whose numeric value is nonzero
            ' enables dropping.
            Me.AllowDrop = CBool(value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Control.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ToolTipText() As String Implements IVB6Control.ToolTipText
        Get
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
            Return VB6Utils.GetTop(Of VB6DriveListBox)(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetTop(Of VB6DriveListBox)(Me, Value)
        End Set
    End Property

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property TopIndex() As Integer
        Get
            ' Sends the message straight to the combo box's default window procedure and reads the
            ' index from Result. The setter passes the new index in WParam.
            Dim _msg As New Message With {.HWnd = Me.Handle, .Msg = &H15B}
            MyBase.DefWndProc(_msg)
            Return _msg.Result.ToInt32
        End Get
        Set(ByVal value As Integer)
            Dim _msg As New Message With {.HWnd = Me.Handle, .Msg = &H15C, .WParam = New IntPtr(value)}
            MyBase.DefWndProc(_msg)
        End Set
    End Property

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

    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Width() As Single Implements IVB6Control.Width
        Get
            Return VB6Utils.GetWidth(Of VB6DriveListBox)(Me)
        End Get
        Set(ByVal Value As Single)
            VB6Utils.SetWidth(Of VB6DriveListBox)(Me, Value)
        End Set
    End Property


    Private _Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    Private _DragIcon As Bitmap
    Private _HelpContextID, _WhatsThisHelpID As Integer

#End Region


    ''' <summary>
    ''' The subclasser on the drop-down list window. It is created or replaced by SubclassListArea
    ''' and stays Nothing until the first drop-down.
    ''' </summary>
    Private WithEvents ListBoxSubclasser As WindowSubclasser

    Private _driveItemList As List(Of DriveItem)
    Private _dragMode As VBRUN.DragModeConstants
    Private _mouseIcon As System.Drawing.Icon
    Private _mousePointer As VBRUN.MousePointerConstants
    Private _oleDropMode As VBRUN.OLEDropConstants
    ''' <summary>
    ''' Starts at -1 so that the first real selection counts as a change and raises Change.
    ''' </summary>
    Private _selectedIndex As Integer = -1
    ''' <summary>
    ''' Nothing after each BuildDriveList, and filled on the first network label lookup that
    ''' follows.
    ''' </summary>
    Private _networkDriveDictionary As StringDictionary(Of String)
    ''' <summary>
    ''' The last top index seen by CheckScroll, which compares against it to decide whether to raise
    ''' Scroll.
    ''' </summary>
    Private _saveTopIndex As Integer

End Class
