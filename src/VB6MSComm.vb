' Wraps the MSCommLib.MSComm serial communications control as a component. The constructor creates
' one MSComm instance held in _control, and every property reads and writes the matching property
' of that instance with no extra logic or caching. The control's OnComm event is caught by a
' private handler and re-raised by name through VB6EventDispatcher, with this wrapper as the
' source. Properties that describe live port state are hidden from the designer and never
' serialized, while configuration properties carry default values so that only changed settings
' are persisted. Two widening conversions move the wrapper in and out of VB6Variant.
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports VBLibrary.Events
<ToolboxBitmap(GetType(IO.Ports.SerialPort)), ToolboxItem(True)> _
<VB6Object("MSCommLib.MSComm", DefaultMember:="CommPort", IgnoreMembers:="Left|Top", TypeLibrary:="MSCommLib", DependsOnAssemblies:="MSCommLib.dll")> _
<DefaultEvent("OnComm")> _
Public Class VB6MSComm
    Inherits VB6Component

    ''' <summary>
    ''' WithEvents is required for the Handles clause on _control_OnComm. The instance is created
    ''' once in the constructor and never replaced, so every property below talks to the same port
    ''' object.
    ''' </summary>
    Private WithEvents _control As MSCommLib.MSComm

    ''' <summary>
    ''' DefaultEvent on the class names this event, so it is the event a designer offers first for
    ''' this component.
    ''' </summary>
    Public Event OnComm As VB6EventHandler

    Sub New()
        ' Creating the COM control here, before any member can run, lets every getter and setter
        ' dereference _control without a null check.
        _control = New MSCommLib.MSComm()
    End Sub


    Public Sub AboutBox()
        _control.AboutBox()
    End Sub

    ''' <summary>
    ''' MSComm raises OnComm with no arguments for receive, transmit and error conditions alike. The
    ''' CommEvent property tells which one occurred, so handlers should read it inside the event.
    ''' </summary>
    Private Sub _control_OnComm() Handles _control.OnComm
        ' The event is routed by name through the library's dispatcher with Me as the source,
        ' instead of a direct RaiseEvent.
        VB6EventDispatcher.Raise(Me, "OnComm")
    End Sub

    Public Overloads Shared Widening Operator CType(ByVal obj As VB6MSComm) As VB6Variant
        ' Lets the wrapper be passed wherever converted code expects a VB6Variant; the reverse
        ' operator below unwraps it again.
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MSComm
        Return VB6Variant.ConvertToType(Of VB6MSComm)(var)
    End Operator

    ''' <summary>
    ''' Browsable(False) plus hidden serialization marks runtime-only state: it is neither shown in
    ''' the property grid nor written into designer code. The same pair is used on every line-state,
    ''' buffer-count and data property below.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Break() As Boolean
        Get
            Return _control.Break
        End Get
        Set(ByVal value As Boolean)
            _control.Break = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CDHolding() As Boolean
        Get
            Return _control.CDHolding
        End Get
        Set(ByVal value As Boolean)
            _control.CDHolding = value
        End Set
    End Property

    ''' <summary>
    ''' EditorBrowsable Advanced additionally hides the timeout properties from the default member
    ''' list, while code can still set them.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Property CDTimeout() As Integer
        Get
            Return _control.CDTimeout
        End Get
        Set(ByVal value As Integer)
            _control.CDTimeout = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CommEvent() As Short
        Get
            ' Holds the code of the condition that caused the most recent OnComm, read by handlers
            ' after the event fires.
            Return _control.CommEvent
        End Get
        Set(ByVal value As Short)
            _control.CommEvent = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CommID() As Integer
        Get
            Return _control.CommID
        End Get
        Set(ByVal value As Integer)
            _control.CommID = value
        End Set
    End Property

    ''' <summary>
    ''' Each DefaultValue must equal the value MSComm starts with, here port 1. The designer writes
    ''' a property only when it differs from this default, so a mismatched default would either drop
    ''' a real setting or persist a redundant one.
    ''' </summary>
    <Category("Behavior"), DefaultValue(CShort(1))> _
    Public Property CommPort() As Short
        Get
            Return _control.CommPort
        End Get
        Set(ByVal value As Short)
            _control.CommPort = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CTSHolding() As Boolean
        Get
            Return _control.CTSHolding
        End Get
        Set(ByVal value As Boolean)
            _control.CTSHolding = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Property CTSTimeout() As Integer
        Get
            Return _control.CTSTimeout
        End Get
        Set(ByVal value As Integer)
            _control.CTSTimeout = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DSRHolding() As Boolean
        Get
            Return _control.DSRHolding
        End Get
        Set(ByVal value As Boolean)
            _control.DSRHolding = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Property DSRTimeout() As Integer
        Get
            Return _control.DSRTimeout
        End Get
        Set(ByVal value As Integer)
            _control.DSRTimeout = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(True)> _
    Public Property DTREnable() As Boolean
        Get
            Return _control.DTREnable
        End Get
        Set(ByVal value As Boolean)
            _control.DTREnable = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(False)> _
    Public Property EOFEnable() As Boolean
        Get
            Return _control.EOFEnable
        End Get
        Set(ByVal value As Boolean)
            _control.EOFEnable = value
        End Set
    End Property

    ''' <summary>
    ''' A DefaultValue given as a type plus the string "0" is converted by the designer to the enum
    ''' member whose value is 0, which for HandshakeConstants is no handshaking.
    ''' </summary>
    <Category("Behavior"), DefaultValue(GetType(MSCommLib.HandshakeConstants), "0")> _
    Public Property Handshaking() As MSCommLib.HandshakeConstants
        Get
            Return _control.Handshaking
        End Get
        Set(ByVal value As MSCommLib.HandshakeConstants)
            _control.Handshaking = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property InBufferCount() As Short
        Get
            ' Writing 0 here empties the receive buffer, which is how converted code discards
            ' pending input.
            Return _control.InBufferCount
        End Get
        Set(ByVal value As Short)
            _control.InBufferCount = value
        End Set
    End Property

    ''' <summary>
    ''' The buffer size is a Short, so it cannot exceed 32767 bytes; the default is 1024.
    ''' </summary>
    <Category("Behavior"), DefaultValue(CShort(1024))> _
    Public Property InBufferSize() As Short
        Get
            Return _control.InBufferSize
        End Get
        Set(ByVal value As Short)
            _control.InBufferSize = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Input() As Object
        Get
            ' Reading Input removes the returned data from the receive buffer, so two reads never
            ' return the same bytes. InputLen limits how much is taken, and InputMode decides
            ' whether a String or a byte array comes back.
            Return _control.Input
        End Get
        Set(ByVal value As Object)
            _control.Input = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(CShort(0))> _
    Public Property InputLen() As Short
        Get
            ' A value of 0 makes each Input read take the whole receive buffer.
            Return _control.InputLen
        End Get
        Set(ByVal value As Short)
            _control.InputLen = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(GetType(MSCommLib.InputModeConstants), "0")> _
    Public Property InputMode() As MSCommLib.InputModeConstants
        Get
            Return _control.InputMode
        End Get
        Set(ByVal value As MSCommLib.InputModeConstants)
            _control.InputMode = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Property Interval() As Integer
        Get
            Return _control.Interval
        End Get
        Set(ByVal value As Integer)
            _control.Interval = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(False)> _
    Public Property NullDiscard() As Boolean
        Get
            Return _control.NullDiscard
        End Get
        Set(ByVal value As Boolean)
            _control.NullDiscard = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property OutBufferCount() As Short
        Get
            Return _control.OutBufferCount
        End Get
        Set(ByVal value As Short)
            _control.OutBufferCount = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(CShort(512))> _
    Public Property OutBufferSize() As Short
        Get
            Return _control.OutBufferSize
        End Get
        Set(ByVal value As Short)
            _control.OutBufferSize = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Output() As Object
        Get
            ' Writing a String or byte array to Output queues it for transmission on the open
            ' port.
            Return _control.Output
        End Get
        Set(ByVal value As Object)
            _control.Output = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue("?")> _
    Public Property ParityReplace() As String
        Get
            ' The character substituted for received bytes that fail the parity check.
            Return _control.ParityReplace
        End Get
        Set(ByVal value As String)
            _control.ParityReplace = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property PortOpen() As Boolean
        Get
            ' Setting True opens the port numbered by CommPort with the current Settings, and
            ' setting False closes it.
            Return _control.PortOpen
        End Get
        Set(ByVal value As Boolean)
            _control.PortOpen = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(CShort(0))> _
    Public Property RThreshold() As Short
        Get
            ' A value of 0 disables receive notifications. A value n raises OnComm once at least n
            ' characters are waiting; for example, 1 fires the event for every incoming character.
            Return _control.RThreshold
        End Get
        Set(ByVal value As Short)
            _control.RThreshold = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(False)> _
    Public Property RTSEnable() As Boolean
        Get
            Return _control.RTSEnable
        End Get
        Set(ByVal value As Boolean)
            _control.RTSEnable = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue("9600,n,8,1")> _
    Public Property Settings() As String
        Get
            ' The default "9600,n,8,1" means 9600 baud, no parity, 8 data bits and 1 stop bit.
            Return _control.Settings
        End Get
        Set(ByVal value As String)
            _control.Settings = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(CShort(0))> _
    Public Property SThreshold() As Short
        Get
            ' A value of 0 disables transmit notifications. A value n raises OnComm when the
            ' output buffer drops below n characters.
            Return _control.SThreshold
        End Get
        Set(ByVal value As Short)
            _control.SThreshold = value
        End Set
    End Property

End Class
