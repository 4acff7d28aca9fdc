' Links VB6-style controls and forms in different windows by sending WM_COPYDATA messages, in the
' way VB6 DDE does. A form acts as server: setting its LinkMode and LinkTopic puts a named
' property on its window and subclasses it. Each client that registers is kept as a DDEClient
' keyed by its window handle. A text box, label or picture box acts as client: setting LinkMode,
' LinkTopic and LinkItem finds the server window by that property and sends Register, then
' Request, Poke or Execute calls. Each message is a DDEData object serialized into unmanaged
' memory and sent synchronously; the other side reads it in WndProc, and ProcessCopyDataMessage
' dispatches it by command.
Option Strict On

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary


''' <summary>
''' Subclasses the linked control's window through NativeWindow, so WndProc sees WM_COPYDATA only
''' while a link is open; AssignHandle and ReleaseHandle bracket each registration.
''' </summary>
Friend Class DDEHelper
    Inherits NativeWindow
    Implements IDisposable

    Private Delegate Function EnumWindowsProc(ByVal hWnd As IntPtr, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' These values travel inside each serialized message, so both ends must agree on them; the
    ''' comments give the direction each command travels.
    ''' </summary>
    Friend Enum DDECommand
        Execute = 4 'Slave
        Register = 1
        HandleChanged = 8     'Server to Slave, Send sent changed text information
        SourceClosed = 9      'Master to Slave.  Propagate closure notification from source to destination
        UnRegister = 2
        Request = 5           'Slave To Master
        PokeValue = 7         'Slave to Master. Send modified text information
        SetValue = 6          'Master to Slave.  Propagate text information
        Notify = 3           'Master to Slave
    End Enum

    ''' <summary>
    ''' Sequential layout matches the Win32 COPYDATASTRUCT that WM_COPYDATA expects in lParam: a
    ''' tag, a byte count and a pointer to the bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Friend Structure COPYDATASTRUCT
        Public dwData As IntPtr
        Public cbData As Int32
        Public lpData As IntPtr
    End Structure

    Private Declare Ansi Function EnumWindows Lib "user32" (ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As Integer) As Integer

    Private Declare Ansi Function GetProp Lib "user32" Alias "GetPropA" (ByVal hWnd As IntPtr, ByRef lpString As String) As Integer

    Private Declare Ansi Function RemoveProp Lib "user32" Alias "RemovePropA" (ByVal hWnd As IntPtr, ByRef lpString As String) As Integer

    Private Declare Auto Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByRef lParam As COPYDATASTRUCT) As Integer

    Private Declare Ansi Function SetProp Lib "user32" Alias "SetPropA" (ByVal hWnd As IntPtr, ByRef lpString As String, ByVal hData As IntPtr) As Integer

    ' For Slaves and Masters
    Private Const WM_COPYDATA As Int32 = &H4A

    Private _LinkTimeout As Short = 50
    Private ReadOnly _control As Control
    ''' <summary>
    ''' Created only when the control is a form; keyed by the client's window handle, which is the
    ''' Sender of each message from that client.
    ''' </summary>
    Private ReadOnly _ddeClients As Dictionary(Of IntPtr, DDEClient)
    Private _active As Boolean
    ''' <summary>
    ''' Window of the server form, found by property lookup in RegisterAsClient; every client-side
    ''' message is sent to it.
    ''' </summary>
    Private _ddeServer As IntPtr
    ''' <summary>
    ''' Input and output for EnumWindow_CBK, which can't receive them as parameters;
    ''' GetWindowByProperty resets both before each enumeration, so lookups must not overlap.
    ''' </summary>
    Private _getWindowByProperty_PropName As String
    Private _getWindowByProperty_RetVal As IntPtr = IntPtr.Zero
    Private _linkItem As String = ""
    Private _linkMode As VBRUN.LinkModeConstants
    Private _linkTopic As String = ""
    ''' <summary>
    ''' Handle the client registered with; UnregisterAsClient sends it as Sender, so the server
    ''' finds the entry even if the control's handle changed after registration.
    ''' </summary>
    Private _originalHandle As IntPtr
    ''' <summary>
    ''' Property name set on the server window, kept so that UnregisterAsServer removes the same
    ''' name.
    ''' </summary>
    Private _windowPropertyName As String = ""

    Public Sub New(ByVal control As Control)
        _control = control
        AddHandler control.Disposed, AddressOf Control_Disposed

        ' The server role is decided once, here, by the control being a form; client controls
        ' never get a client table.
        If IsDDEServer Then _ddeClients = New Dictionary(Of IntPtr, DDEClient)
    End Sub

    Private ReadOnly Property ControlHandle As IntPtr
        Get
            Return _control.Handle
        End Get
    End Property

    Private Sub CheckIsActive()
        If Not _active Then Err.Raise(293, , "DDE Method invoked with no channel open")
    End Sub

    Private Sub Control_Disposed(ByVal sender As Object, ByVal e As EventArgs)
        Dispose()
    End Sub

    ''' <summary>
    ''' Returns at once unless a link is open; both unregister paths clear _active, so a second call
    ''' does nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _active Then Return

        If IsDDEServer Then
            UnregisterAsServer()
        Else
            UnregisterAsClient()
        End If
    End Sub

    Private Function EnumWindow_CBK(ByVal hWnd As IntPtr, ByVal lParam As Integer) As Integer
        ' Returning 0 stops EnumWindows at the first window that carries the property; returning 1
        ' moves on to the next top-level window.
        If 0 <> GetProp(hWnd, _getWindowByProperty_PropName) Then
            _getWindowByProperty_RetVal = hWnd
            Return 0
        Else
            Return 1
        End If
    End Function

    Private Function ExecuteCommand(ByVal dde As DDEData) As Boolean
        Dim form As VB6Form = CType(_control, VB6Form)
        Dim commandText As String = dde.Text
        ' Starts nonzero, so a LinkExecute handler that leaves cancel untouched refuses the
        ' command; only setting it to 0 accepts it.
        Dim cancel As Short = -1
        Events.VB6LinkExecuteEventDispatcher.Raise(form, "LinkExecute", commandText, cancel)

        ' True makes ProcessCopyDataMessage reply Integer.MinValue, which LinkExecute on the
        ' sending side turns into error 285.
        Return cancel <> 0
    End Function

    Private Function GetSourceWindowPropertyName(ByVal appTitle As String, Optional ByVal lnkTopic As String = "") As String
        ' Lowercased so lookups ignore case. For example, appTitle "MyApp" with topic "Form1"
        ' gives "DDESourceWindow=myapp|form1"; a client whose LinkTopic is "MyApp|Form1" passes
        ' the whole topic as appTitle and gets the same name.
        Dim ret As String = "DDESourceWindow=" & appTitle.ToLower()

        If lnkTopic.Length > 0 Then
            ret &= "|" & lnkTopic.ToLower()
        End If

        Return ret
    End Function

    Friend Function GetWindowByProperty(ByVal propName As String) As IntPtr
        _getWindowByProperty_RetVal = IntPtr.Zero
        _getWindowByProperty_PropName = propName
        ' The enumeration is synchronous, so the callback is done with the shared fields when it
        ' returns; Zero means no top-level window carries the property.
        EnumWindows(AddressOf EnumWindow_CBK, 0)
        Return _getWindowByProperty_RetVal
    End Function

    Private Sub HandleChanged(ByVal dde As DDEData)
        Dim client As DDEClient = Nothing

        ' The client sends its new window handle in Number while Sender is still the old one; the
        ' entry is re-keyed, for example from 0x100 to 0x200, so later messages from the new
        ' handle find it.
        If _ddeClients.TryGetValue(dde.Sender, client) Then
            _ddeClients.Remove(dde.Sender)
            client.Handle = New IntPtr(dde.Number)
            _ddeClients.Add(client.Handle, client)
        End If
    End Sub

    Private Shared Function IsTextBoxOrLabel(ByVal ctrl As Object) As Boolean
        Return TypeOf ctrl Is VB6TextBox OrElse TypeOf ctrl Is VB6Label
    End Function

    Private ReadOnly Property IsDDEServer As Boolean
        Get
            Return TypeOf _control Is VB6Form
        End Get
    End Property

    Private ReadOnly Property IVB6Control As IVB6Control
        Get
            Return TryCast(_control, IVB6Control)
        End Get
    End Property

    Public Sub LinkExecute(ByVal command As String)
        CheckIsActive()

        ' Number is unused for Execute; the command string travels in Text.
        Dim dde As New DDEData(DDECommand.Execute, ControlHandle, 0, command, Nothing)
        Dim result As Integer = dde.Send(_ddeServer, ControlHandle)
        dde.Dispose()

        ' Integer.MinValue is the refusal reply that the server sets in ProcessCopyDataMessage.
        If result = Integer.MinValue Then Err.Raise(285, , "Foreign application won't perform DDE method or operation")
    End Sub

    Public Sub LinkPoke()
        CheckIsActive()

        Dim dde As DDEData

        ' Text boxes and labels poke their Text; any other control is treated as a picture box and
        ' pokes its Picture as bitmap bytes.
        If IsTextBoxOrLabel(_control) Then
            dde = New DDEData(DDECommand.PokeValue, ControlHandle, 0, _control.Text, Nothing)
        Else
            Dim pb = CType(_control, VB6PictureBox)
            dde = New DDEData(DDECommand.PokeValue, ControlHandle, 0, "", pb.Picture)
        End If

        dde.Send(_ddeServer, ControlHandle)
        dde.Dispose()
    End Sub

    Public Sub LinkRequest()
        CheckIsActive()

        ' The server answers with a separate SetValue message sent back to this window, which
        ' SetValue below applies.
        Dim dde As New DDEData(DDECommand.Request, ControlHandle, 0, "", Nothing)
        dde.Send(_ddeServer, ControlHandle)
        dde.Dispose()
    End Sub

    Public Sub LinkSend()

        ' For any control that isn't a PictureBox, LinkSend is rejected unless the configuration
        ' allows it.
        If Not TypeOf _control Is PictureBox AndAlso Not VB6Config.DDEAllowLinkSend Then
            VB6Errors.ObjectDoesntSupportPropertyOrMethod(Nothing)
        End If

        ' Server state lives on the parent form's helper, so only a control placed directly on a
        ' VB6Form can push to clients; otherwise nothing is sent.
        Dim frm As VB6Form = TryCast(_control.Parent, VB6Form)

        If frm Is Nothing Then Return

        For Each client As DDEClient In frm.DDEHelper._ddeClients.Values
            ' Only clients whose LinkItem named this control receive the value.
            If client.SourceControl IsNot _control Then Continue For

            Dim dde As DDEData = client.GetDDEData(DDECommand.SetValue, True)

            If dde Is Nothing Then Continue For

            dde.Send(client.Handle, frm.Handle)
            dde.Dispose()
        Next
    End Sub

    Private Sub NotifyClient(ByVal dde As DDEData)
        ' Notify mode only raises LinkNotify, leaving the control to call LinkRequest; Automatic
        ' applies the pushed data directly; Manual ignores the message.
        If LinkMode = VBRUN.LinkModeConstants.vbLinkNotify Then
            VB6Utils.DispatchEvent(IVB6Control, "LinkNotify")

        ElseIf LinkMode = VBRUN.LinkModeConstants.vbLinkAutomatic Then

            If IsTextBoxOrLabel(_control) Then
                _control.Text = dde.Text
            Else
                CType(_control, VB6PictureBox).Picture = dde.Picture
            End If
        End If
    End Sub

    ' Slave to Master. Modified Text changed
    Private Sub PokeValue(ByVal dde As DDEData)
        Dim client As DDEClient = Nothing

        ' Unknown senders are ignored, and so are clients registered with "*", which have no
        ' source control.
        If _ddeClients.TryGetValue(dde.Sender, client) Then
            If client.SourceControl IsNot Nothing Then
                If IsTextBoxOrLabel(client.SourceControl) Then
                    client.SourceControl.Text = dde.Text
                Else
                    CType(client.SourceControl, VB6PictureBox).Picture = dde.Picture
                End If
            End If
        End If
    End Sub

    Friend Function ProcessCopyDataMessage(ByRef m As Message) As Boolean
        ' Returning False hands the message to the base window procedure in WndProc, so nothing is
        ' interpreted once the link is closed.
        If m.Msg <> WM_COPYDATA OrElse Not _active Then Return False

        Dim dde As DDEData = DDEData.CreateFromPointer(m.LParam)

        If dde Is Nothing Then Return False

        ' The default reply of 1 means handled; Register and Execute replace it with
        ' Integer.MinValue to signal refusal to the sender.
        m.Result = New IntPtr(1)

        Select Case dde.Command
            Case DDECommand.Register
                If RegisterClient(dde) Then m.Result = New IntPtr(Integer.MinValue)

            Case DDECommand.UnRegister
                UnregisterClient(dde)

            Case DDECommand.Notify
                NotifyClient(dde)

            Case DDECommand.Execute
                If ExecuteCommand(dde) Then m.Result = New IntPtr(Integer.MinValue)

            Case DDECommand.Request
                RequestValue(dde)

            Case DDECommand.SetValue
                SetValue(dde)

            Case DDECommand.PokeValue
                PokeValue(dde)

            Case DDECommand.HandleChanged
                HandleChanged(dde)

            Case DDECommand.SourceClosed
                SourceClosed()
        End Select

        Return True
    End Function

    Private Sub RegisterAsClient(ByVal linkMode_ As VBRUN.LinkModeConstants, ByVal linkTopic_ As String, ByVal linkItem_ As String)
        ' A LinkOpen handler sets this nonzero to cancel; the link then stays closed and no error
        ' is raised.
        Dim cancel_ As Short = 0

        Events.VB6ByrefShortEventDispatcher.Raise(IVB6Control, "LinkOpen", cancel_)

        If cancel_ = 0 Then
            ' The client's LinkTopic already holds "app|topic", so passing it alone as the app
            ' title rebuilds the name the server stored.
            Dim windowPropertyName As String = GetSourceWindowPropertyName(linkTopic_)
            _ddeServer = GetWindowByProperty(windowPropertyName)

            If _ddeServer.Equals(IntPtr.Zero) Then Err.Raise(282, , "No foreign application responded to DDE Initiate")

            ' The link mode goes in Number and the item (a control name on the server form, or
            ' "*") in Text, which is where RegisterClient reads them.
            Dim dde As New DDEData(DDECommand.Register, ControlHandle, CType(linkMode_, Int16), linkItem_, Nothing)
            Dim result As Integer = dde.Send(_ddeServer, ControlHandle)
            dde.Dispose()

            If result = Integer.MinValue Then Err.Raise(282, , "No foreign application responded to DDE Initiate")

            ' Subclassing starts only after the server accepted, so a failed registration leaves
            ' the control unhooked and _active false.
            AssignHandle(ControlHandle)
            _active = True
            _originalHandle = ControlHandle

            ' An automatic link fetches the current value at once instead of waiting for the first
            ' change.
            If linkMode_ = VBRUN.LinkModeConstants.vbLinkAutomatic Then LinkRequest()
        End If
    End Sub

    Private Sub RegisterAsServer(ByVal linkTopic_ As String)
        _windowPropertyName = GetSourceWindowPropertyName(VB6Config.DDEAppTitle, linkTopic_)
        ' The window points to itself through the property; lookups only test that the property is
        ' nonzero.
        SetProp(ControlHandle, _windowPropertyName, ControlHandle)
        AssignHandle(ControlHandle)
        _active = True
    End Sub

    Private Function RegisterClient(ByVal dde As DDEData) As Boolean
        Dim parameters() As Object = New Object() {CShort(0)}
        ' The form's LinkOpen handler gets the cancel flag through the parameters array and may
        ' change it.
        VB6Utils.DispatchEvent(VB6Form, "LinkOpen", parameters)

        If CShort(parameters(0)) <> 0 Then
            VB6Utils.DispatchEvent(VB6Form, "LinkClose")
            Return True
        End If

        Dim clientHandle As IntPtr = dde.Sender

        ' A repeat Register from the same window replaces the earlier link; the old entry raises
        ' LinkClose and drops its change handler first.
        If _ddeClients.ContainsKey(clientHandle) Then UnregisterClient(dde)

        ' Number carries the mode, which the client cast to Int16.
        Dim clientLinkMode As VBRUN.LinkModeConstants = CType(CShort(dde.Number), VBRUN.LinkModeConstants)
        Dim name As String = dde.Text
        Dim ctrl As Control = Nothing

        ' "*" links to the form without a source control, so such a client never gets Change
        ' pushes or request replies.
        If name <> "*" Then
            ctrl = VB6Utils.GetControlFromName(_control, name)
            ' An unknown control name throws rather than replying Integer.MinValue.
            If ctrl Is Nothing Then Throw New Exception("Invalid server control")
        End If

        Dim client As New DDEClient(Me, clientHandle, ctrl, clientLinkMode)
        _ddeClients.Add(clientHandle, client)

        Return False
    End Function

    Private Sub RequestValue(ByVal dde As DDEData)
        Dim client As DDEClient = Nothing

        If _ddeClients.TryGetValue(dde.Sender, client) Then
            Dim data As DDEData = client.GetDDEData(DDECommand.SetValue, True)

            If data IsNot Nothing Then
                ' The reply goes straight back to the requesting window as SetValue, carrying the
                ' current text or picture.
                data.Send(dde.Sender, ControlHandle)
                data.Dispose()
            End If
        End If
    End Sub

    Private Sub SetModeTopicItem(ByVal linkMode_ As VBRUN.LinkModeConstants, ByVal linkTopic_ As String, ByVal linkItem_ As String)
        ' No link is ever opened or closed in design mode.
        If VB6Utils.IsDesignMode Then Return

        If IsDDEServer Then

            ' No registration happens while the form is initializing.
            If VB6Form.ObjectIsInitializing Then Return

            ' A form serves only in Automatic mode with a topic; the topic alone names it, so
            ' LinkItem is ignored.
            Dim registerAsDdeServer As Boolean = linkMode_ = VBRUN.LinkModeConstants.vbLinkAutomatic AndAlso linkTopic_ <> ""

            ' Acting only when the wanted state differs from _active keeps repeated property sets
            ' from registering twice.
            If registerAsDdeServer <> _active Then
                If registerAsDdeServer Then
                    RegisterAsServer(linkTopic_)
                Else
                    UnregisterAsServer()
                End If
            End If
        Else
            ' A client needs all three: a mode other than None, a topic and an item. Clearing any
            ' one of them closes an open link.
            Dim registerAsDdeClient As Boolean = linkMode_ <> VBRUN.LinkModeConstants.vbLinkNone AndAlso linkTopic_ <> "" AndAlso linkItem_ <> ""

            If registerAsDdeClient <> _active Then

                If registerAsDdeClient Then
                    RegisterAsClient(linkMode_, linkTopic_, linkItem_)
                Else
                    UnregisterAsClient()
                End If
            End If
        End If
    End Sub

    Public Property LinkItem As String
        Get
            Return _linkItem
        End Get
        Set(ByVal value As String)
            ' Called before storing, so the new value goes in as a parameter while the other two
            ' come from the current properties.
            SetModeTopicItem(LinkMode, LinkTopic, value)
            _linkItem = value
        End Set
    End Property

    Public Property LinkMode As VBRUN.LinkModeConstants
        Get
            Return _linkMode
        End Get
        Set(ByVal value As VBRUN.LinkModeConstants)
            ' Accepts only values from vbLinkNone through vbLinkNotify.
            If CShort(value) < CShort(VBRUN.LinkModeConstants.vbLinkNone) OrElse CShort(value) > CShort(VBRUN.LinkModeConstants.vbLinkNotify) Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If

            If CShort(value) <> CShort(VBRUN.LinkModeConstants.vbLinkNone) AndAlso IsDDEServer Then
                ' During design or form initialization, a server mode is stored unchecked and no
                ' link is opened.
                If VB6Utils.IsDesignMode OrElse VB6Form.ObjectIsInitializing Then
                    _linkMode = value
                    Return
                ElseIf LinkTopic.Length = 0 Then
                    Err.Raise(297, , "Can't set LinkMode; invalid LinkTopic")
                End If
            End If

            SetModeTopicItem(value, LinkTopic, LinkItem)
            ' If registration didn't leave a link open (for example, a client with an empty
            ' LinkItem setting vbLinkAutomatic), the stored mode falls back to vbLinkNone.
            If CShort(value) <> CShort(VBRUN.LinkModeConstants.vbLinkNone) AndAlso Not _active Then
                value = VBRUN.LinkModeConstants.vbLinkNone
            End If

            _linkMode = value
        End Set
    End Property

    Public Property LinkTimeout As Short
        Get
            Return _LinkTimeout
        End Get
        Set(ByVal value As Short)
            _LinkTimeout = value
        End Set
    End Property

    Public Property LinkTopic As String
        Get
            Return _linkTopic
        End Get
        Set(ByVal value As String)
            value = Functions.FixNullString(value)

            ' A client topic must have the "app|topic" form that RegisterAsClient relies on; an
            ' empty topic is allowed and closes the link.
            If Not IsDDEServer AndAlso value.Length > 0 AndAlso Not value.Contains("|") Then VB6Errors.InvalidPropertyValue(Nothing)

            SetModeTopicItem(LinkMode, value, LinkItem)

            _linkTopic = value
        End Set
    End Property

    Private Sub SetValue(ByVal dde As DDEData)
        If IsTextBoxOrLabel(_control) Then
            _control.Text = dde.Text
        Else
            CType(_control, VB6PictureBox).Picture = dde.Picture
        End If
    End Sub

    Private Sub SourceClosed()
        ' Raised when the server form closes its side of the link; no link state changes here.
        Events.VB6EventDispatcher.Raise(IVB6Control, "LinkClose")
    End Sub

    Private ReadOnly Property VB6Form As VB6Form
        Get
            Return TryCast(_control, VB6Form)
        End Get
    End Property

    Private Sub UnregisterAsClient()
        ' Sender is the handle used at registration, so the server's table lookup matches.
        Dim dde As New DDEData(DDECommand.UnRegister, _originalHandle, 0, "", Nothing)
        dde.Send(_ddeServer, ControlHandle)
        dde.Dispose()

        _active = False
        ' After ReleaseHandle, WndProc no longer sees this window's messages; LinkClose is raised
        ' last.
        ReleaseHandle()

        VB6Utils.DispatchEvent(IVB6Control, "LinkClose")
    End Sub

    Private Sub UnregisterAsServer()
        ' The guard lets both Dispose and SetModeTopicItem call this without doing the work twice.
        If Not _active Then Return

        For Each client As DDEClient In _ddeClients.Values
            ' LinkClose fires on the form once for each client.
            VB6Utils.DispatchEvent(VB6Form, "LinkClose")

            Dim dde As New DDEData(DDECommand.SourceClosed, Nothing, 0, "", Nothing)

            If dde IsNot Nothing Then
                ' Each client is told the source closed before its change handler is removed.
                dde.Send(client.Handle, Handle)
                dde.Dispose()
                client.Dispose()
            End If
        Next
        _ddeClients.Clear()
        ' Removing the property hides this form from GetWindowByProperty, so new clients can't
        ' find it.
        RemoveProp(ControlHandle, _windowPropertyName)
        ReleaseHandle()

        _active = False
    End Sub

    Private Sub UnregisterClient(ByVal dde As DDEData)
        Dim clientHandle As IntPtr = dde.Sender

        If _ddeClients.ContainsKey(clientHandle) Then
            ' Messages from windows not in the table are ignored, and no LinkClose is raised.
            VB6Utils.DispatchEvent(VB6Form, "LinkClose")
            _ddeClients(clientHandle).Dispose()
            _ddeClients.Remove(clientHandle)
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Only messages not handled here reach the base procedure; a handled WM_COPYDATA is not
        ' passed on.
        If Not ProcessCopyDataMessage(m) Then
            MyBase.WndProc(m)
        End If
    End Sub

    ''' <summary>
    ''' Server-side record of one linked client window: the control on the form it follows, its
    ''' mode, and the change handler that pushes updates to it.
    ''' </summary>
    Private Class DDEClient
        Implements IDisposable

        Public ReadOnly LinkMode As VBRUN.LinkModeConstants
        Public ReadOnly Owner As DDEHelper
        Public ReadOnly SourceControl As Control
        ''' <summary>
        ''' Writable because HandleChanged re-keys the client to a new window handle.
        ''' </summary>
        Public Handle As IntPtr

        Private ReadOnly _changeHandler As Events.VB6EventHandler

        Public Sub New(ByVal owner As DDEHelper, ByVal handle As IntPtr, ByVal sourceControl As Control, ByVal linkMode As VBRUN.LinkModeConstants)
            Me.Owner = owner
            Me.Handle = handle
            Me.SourceControl = sourceControl
            Me.LinkMode = linkMode

            ' Manual links and "*" links register no handler; they get data only when the client
            ' requests it.
            If sourceControl Is Nothing _
                OrElse linkMode <> VBRUN.LinkModeConstants.vbLinkAutomatic AndAlso linkMode <> VBRUN.LinkModeConstants.vbLinkNotify Then
                Return
            End If

            _changeHandler = AddressOf Control_Changed

            If TypeOf sourceControl Is VB6TextBox Then
                AddHandler CType(sourceControl, VB6TextBox).Change, _changeHandler
            ElseIf TypeOf sourceControl Is VB6Label Then
                AddHandler CType(sourceControl, VB6Label).Change, _changeHandler
            ElseIf TypeOf sourceControl Is VB6PictureBox Then
                AddHandler CType(sourceControl, VB6PictureBox).Change, _changeHandler
            End If
        End Sub

        Private Sub Control_Changed()
            Dim dde As DDEData

            ' Notify sends no payload, and the client raises LinkNotify and asks for data later;
            ' Automatic sends the value, so the client applies it directly.
            If LinkMode = VBRUN.LinkModeConstants.vbLinkNotify Then
                dde = GetDDEData(DDECommand.Notify, False)
            Else
                dde = GetDDEData(DDECommand.SetValue, True)
            End If

            If dde Is Nothing Then Return

            dde.Send(Handle, Owner.ControlHandle)
            dde.Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Nothing was subscribed in these cases, which matches the early return in the
            ' constructor.
            If _changeHandler Is Nothing OrElse SourceControl Is Nothing Then Return

            If TypeOf SourceControl Is VB6TextBox Then
                RemoveHandler CType(SourceControl, VB6TextBox).Change, _changeHandler
            ElseIf TypeOf SourceControl Is VB6Label Then
                RemoveHandler CType(SourceControl, VB6Label).Change, _changeHandler
            ElseIf TypeOf SourceControl Is VB6PictureBox Then
                RemoveHandler CType(SourceControl, VB6PictureBox).Change, _changeHandler
            End If
        End Sub

        Public Function GetDDEData(ByVal command As DDECommand, ByVal includeData As Boolean) As DDEData
            If SourceControl Is Nothing Then Return Nothing

            If Not includeData Then
                ' Messages built here leave Sender as Zero.
                Return New DDEData(command, Nothing, 0, "", Nothing)
            ElseIf IsTextBoxOrLabel(SourceControl) Then
                Return New DDEData(command, Nothing, 0, SourceControl.Text, Nothing)
            Else
                Dim pb = CType(SourceControl, VB6PictureBox)
                Return New DDEData(command, Nothing, 0, "", pb.Picture)
            End If
        End Function
    End Class

    ''' <summary>
    ''' Message payload: the whole object is serialized with BinaryFormatter and its bytes placed in
    ''' unmanaged memory for WM_COPYDATA; the receiver rebuilds a copy in CreateFromPointer.
    ''' </summary>
    <Serializable>
    Public Class DDEData
        Implements IDisposable

        Public ReadOnly Bytes() As Byte
        Public ReadOnly Command As DDECommand
        Public ReadOnly Number As Int32
        Public ReadOnly Sender As IntPtr
        Public ReadOnly Text As String

        ''' <summary>
        ''' Left out of serialization because it points into this process's memory; it exists only
        ''' on the sending side.
        ''' </summary>
        <NonSerialized>
        Private _cds As COPYDATASTRUCT

        Public Sub New(ByVal command As DDECommand, ByVal sender As IntPtr, ByVal number As Int32, ByVal text As String, Optional ByVal image As Drawing.Image = Nothing)
            Me.Command = command
            Me.Sender = sender
            Me.Number = number
            Me.Text = text

            If image IsNot Nothing Then
                Dim ms As New MemoryStream
                image.Save(ms, ImageFormat.Bmp)
                ' Pictures travel as BMP bytes; GetBuffer returns the stream's underlying array,
                ' which Picture reads back.
                Bytes = ms.GetBuffer
            End If

            ' Built last, so every serialized field is already set; the unmanaged copy is fixed at
            ' construction and must be freed by Dispose.
            _cds = CopyToStructure()
        End Sub

        Private Function CopyToStructure() As COPYDATASTRUCT
            Dim bf As IFormatter = New BinaryFormatter
            Dim ret As COPYDATASTRUCT
            Dim ms As New MemoryStream
            bf.Serialize(ms, Me)
            ms.Flush()
            Dim bytes() As Byte = ms.GetBuffer
            Dim byteCount As Int32 = bytes.Length

            ' This object owns the memory until Dispose; the receiver copies the bytes out in
            ' CreateFromPointer while handling the message, so callers Dispose right after Send.
            Dim intPtr As IntPtr = Marshal.AllocCoTaskMem(byteCount)
            Marshal.Copy(bytes, 0, intPtr, byteCount)

            ret.dwData = IntPtr.Zero
            ret.cbData = byteCount
            ret.lpData = intPtr

            Return ret
        End Function

        Public Shared Function CreateFromPointer(ByVal ptr As IntPtr) As DDEData
            ' The lParam of WM_COPYDATA points to the sender's COPYDATASTRUCT, which the system
            ' has copied, with its data, into this process.
            Dim cds As COPYDATASTRUCT = CType(Marshal.PtrToStructure(ptr, GetType(COPYDATASTRUCT)), COPYDATASTRUCT)
            Dim byteCount As Int32 = cds.cbData
            Dim bytes(0 To byteCount - 1) As Byte
            Marshal.Copy(cds.lpData, bytes, 0, byteCount)

            Dim ms As New MemoryStream(bytes)
            Dim bf As IFormatter = New BinaryFormatter
            ' The binder limits which types can be created while deserializing, and anything else
            ' throws; a payload of another type yields Nothing, which ProcessCopyDataMessage
            ' treats as unhandled.
            bf.Binder = New DDEDataBinder()
            Return TryCast(bf.Deserialize(ms), DDEData)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Zeroing the pointer turns a second Dispose into a no-op.
            If Not _cds.lpData.Equals(IntPtr.Zero) Then
                Marshal.FreeCoTaskMem(_cds.lpData)
                _cds.lpData = IntPtr.Zero
            End If
        End Sub

        Public Function Send(ByVal targetWindow As IntPtr, ByVal senderWindow As IntPtr) As Integer
            ' The sender window goes in wParam, as WM_COPYDATA requires; the return value is the
            ' receiver's m.Result, such as 1 or Integer.MinValue from ProcessCopyDataMessage.
            Return SendMessage(targetWindow, WM_COPYDATA, senderWindow, _cds)
        End Function

        Public ReadOnly Property Picture As Image
            Get
                If Bytes Is Nothing Then Return Nothing
                ' Decodes a new Image on every read.
                Return Image.FromStream(New MemoryStream(Bytes))
            End Get
        End Property
    End Class

    ' Only the types that make up a DDEData message may be read from another window.
    Private NotInheritable Class DDEDataBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Types are matched only by full name; the assembly name is not checked.
            Dim allowed() As Type = {GetType(DDEData), GetType(DDECommand), GetType(IntPtr), GetType(String), GetType(Byte())}

            For Each t As Type In allowed
                If t.FullName = typeName Then Return t
            Next

            Throw New SerializationException("Unexpected type in DDE data: " & typeName)
        End Function
    End Class
End Class
