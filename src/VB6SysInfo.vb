' Turns Windows broadcast messages sent to the parent form into VB6-style events, and exposes
' read-only power, OS and screen details. EndInit wraps the parent form's handle in a
' WindowSubclasser, and because that field is declared WithEvents, its CallBackProc callback is
' routed to m_Subclasser_CallBackProc. The callback decodes the message and its WParam, reads the
' DEV_BROADCAST structures from LParam for device changes, and raises events through the
' dispatchers. For query messages it writes a deny value into m.Result when a handler cancels.
' Dispose releases the subclasser. The properties recompute their values on every read.
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports VBLibrary.Events

<DefaultEvent("ConfigChangeCancelled")>
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.HelpProvider))>
<ToolboxItem(True)>
<VB6Object("SysInfoLib.SysInfo", IgnoreMembers:="Left|Top")>
Public Class VB6SysInfo
    Inherits VB6Component
    Implements ISupportInitialize

#Region "Declare Constants"

#Region "API Constants"
    ''' <summary>
    ''' These are the WParam codes of WM_DEVICECHANGE that the inner Select in the callback compares
    ''' against.
    ''' </summary>
    Const DBT_QUERYCHANGECONFIG As Integer = &H17
    Const DBT_CONFIGCHANGED As Integer = &H18
    Const DBT_CONFIGCHANGECANCELED As Integer = &H19

    ''' <summary>
    ''' The device codes form a contiguous range apart from the custom-event code, and each one maps
    ''' to one raised event further down.
    ''' </summary>
    Const DBT_DEVICEARRIVAL As Integer = &H8000 ' device is now here
    Const DBT_DEVICEQUERYREMOVE As Integer = &H8001 ' device going away
    Const DBT_DEVICEQUERYREMOVEFAILED As Integer = &H8002 ' someone says no
    Const DBT_DEVICEREMOVEPENDING As Integer = &H8003 ' will go away soon
    Const DBT_DEVICEREMOVECOMPLETE As Integer = &H8004 ' device is gone
    Const DBT_CUSTOMEVENT As Integer = &H8006 ' user-defined event

#End Region 'API Constants

#End Region 'Declare Constants

#Region "API Structures"
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '   RegisterDeviceNotification structures
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Private Class DEV_BROADCAST_DEVICEINTERFACE
        ''' <summary>
        ''' These classes are declared as classes rather than structures so that
        ''' Marshal.PtrToStructure(IntPtr, Object) can fill an existing instance, which that
        ''' overload requires to be a reference type.
        ''' </summary>
        Public dbcc_size As Integer
        Public dbcc_devicetype As Integer
        Public dbcc_reserved As Integer
        ''' <summary>
        ''' The 16 GUID bytes plus the three leading Integers make the 28-byte prefix that the
        ''' callback subtracts before it computes the name length.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.U1, SizeConst:=16)> _
        Public dbcc_classguid() As Byte
        ''' <summary>
        ''' The fixed 128-character size applies when PtrToStructure copies the name. The callback
        ''' then trims the result to the length it derives from dbcc_size.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> _
        Public dbcc_name() As Char
    End Class

    ''' <summary>
    ''' This class shares its first three fields with the other two layouts, so it can be read first
    ''' from any LParam to learn dbcc_devicetype before the full layout is chosen.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Class DEV_BROADCAST_HDR
        Public dbcc_size As Integer
        Public dbcc_devicetype As Integer
        Public dbcc_reserved As Integer
    End Class

    <StructLayout(LayoutKind.Sequential)> _
    Private Class DEV_BROADCAST_VOLUME
        Public dbcv_size As Integer
        Public dbcv_devicetype As Integer
        Public dbcv_reserved As Integer
        ''' <summary>
        ''' In the Win32 volume layout, bit 0 of this mask stands for drive A, bit 1 for B, and so
        ''' on. The mask reaches event handlers unchanged as DriveLetter, so 8 (bit 3) means D.
        ''' </summary>
        Public dbcv_unitmask As Integer
        Public dbcv_flags As Integer
    End Class

#End Region 'API Structures

#Region "Methods"
    ''' <summary>
    ''' Design-time initialization does nothing here; all setup is deferred to EndInit, when the
    ''' parent form is known.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit

    End Sub

    'release everything
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The guard makes repeated Dispose calls harmless: the subclasser and the base class are
        ' released only on the first call. The subclasser is released whether or not disposing is
        ' True.
        If Not _disposedValue Then
            ' Free your own state (unmanaged objects).
            If _subclasser IsNot Nothing Then _subclasser.Dispose()
            MyBase.Dispose(disposing)
        End If
        _disposedValue = True  'marked as disposed
    End Sub

    Private _disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Runs after the designer has set up the component. Without a parent Form no subclasser is
    ''' created, and then none of the events in this class are ever raised.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        Dim f As System.Windows.Forms.Form
        f = TryCast(MyBase.ParentForm, System.Windows.Forms.Form)
        If Not f Is Nothing Then
            ' Reading f.Handle creates the form's window if it doesn't exist yet. Assigning the
            ' WithEvents field also attaches m_Subclasser_CallBackProc.
            _subclasser = New WindowSubclasser(f.Handle)
        End If
    End Sub

    ''' <summary>
    ''' m is passed ByRef so that the m.Result values set for denied queries reach the subclasser
    ''' and go back to Windows. Messages not listed here pass through without a raised event.
    ''' </summary>
    Private Sub m_Subclasser_CallBackProc(ByRef m As System.Windows.Forms.Message) Handles _subclasser.CallBackProc
        Select Case m.Msg
            Case Win32.WM_TIMECHANGE
                VB6EventDispatcher.Raise(Me, "TimeChanged")

            Case Win32.WM_SETTINGCHANGE
                ' The WParam is narrowed to Short for the SettingChanged event's argument.
                VB6SettingChangedEventDispatcher.Raise(Me, "SettingChanged", CShort(m.WParam.ToInt32))

            Case Win32.WM_SYSCOLORCHANGE
                VB6EventDispatcher.Raise(Me, "SysColorsChanged")

            Case Win32.WM_DEVMODECHANGE
                VB6EventDispatcher.Raise(Me, "DevModeChanged")

            Case Win32.WM_DISPLAYCHANGE
                VB6EventDispatcher.Raise(Me, "DisplayChanged")

            ' For power broadcasts the event depends on WParam. Unlisted codes raise nothing.
            Case Win32.WM_POWERBROADCAST
                Select Case m.WParam.ToInt32
                    Case Win32.PBT_APMQUERYSUSPEND

                        'This message provides an opportunity for applications and
                        'kernel-mode drivers to halt system shutdown.
                        'Return TRUE to allow the system to suspend if all
                        'applications and drivers permit suspension.
                        'Return BROADCAST_QUERY_DENY to halt the suspension.

                        Dim Cancel As Boolean = False
                        ' Cancel starts False, so the suspend is denied only when Cancel is True
                        ' after dispatch. Otherwise m.Result is left as it is.
                        VB6Utils.DispatchCancelableEvent(Of Boolean)(Me, "PowerQuerySuspend", Cancel)

                        If Cancel = True Then
                            ' This is the same deny value used for configuration and
                            ' device-removal queries below.
                            m.Result = CType(&H424D5144, IntPtr) 'Deny query
                        End If

                    Case Win32.PBT_APMSUSPEND
                        'The computer is about to enter a suspended state.
                        VB6EventDispatcher.Raise(Me, "PowerSuspend")
                    ' Three codes, including the literal 18, all raise the same PowerResume event.
                    Case Win32.PBT_APMRESUMECRITICAL, Win32.PBT_APMRESUMESUSPEND, 18
                        'The system is resuming from a suspended state.
                        'This message is sent after PBT_APMRESUMECRITICAL if the system
                        'has been suspended for more than two minutes.
                        'Otherwise, this message is sent after PBT_APMRESUMESUSPEND.
                        VB6EventDispatcher.Raise(Me, "PowerResume")
                    Case 10 'PBT_APMPOWERSTATUSCHANGE
                        'A change in the power status of the computer has been detected.
                        VB6EventDispatcher.Raise(Me, "PowerStatusChanged")
                End Select
            ' DeviceData and DriveLetter keep their defaults ("" and 0) unless LParam holds a
            ' device-interface or volume record. When LParam is zero, DBHEADER stays all zeros, so
            ' the device type reported is 0.
            Case Win32.WM_DEVICECHANGE
                'Used by devices to detect a disk change

                'Key variables used for passing information to our
                'generic device message return handlers
                Dim DBHEADER As New DEV_BROADCAST_HDR
                Dim DBDEVICEINTERFACE As DEV_BROADCAST_DEVICEINTERFACE
                Dim DBVOLUME As DEV_BROADCAST_VOLUME
                Dim DeviceData As String = ""
                Dim DriveLetter As Integer = 0

                'Parse the information in the message pointer
                If (m.LParam <> IntPtr.Zero) Then
                    ' Only the common header is read first. Its dbcc_devicetype decides which
                    ' fuller layout to read next from the same pointer.
                    Marshal.PtrToStructure(m.LParam, DBHEADER)

                    'Grab just the essential header information and put it into the header class object.
                    Try
                        If DBHEADER.dbcc_devicetype = Win32.DBT_DEVTYP_DEVICEINTERFACE Then
                            'Grab the device interface data and put it into the device interface class object.
                            DBDEVICEINTERFACE = New DEV_BROADCAST_DEVICEINTERFACE()
                            ' The name length in characters is the total size less the 28-byte
                            ' prefix, halved for two-byte Unicode chars. For example, dbcc_size 60
                            ' gives (60 − 28) / 2 = 16 characters.
                            Dim iLen As Integer = CType((DBHEADER.dbcc_size - 28) / 2, Integer)
                            ' New Char(iLen) allocates iLen + 1 elements, but the String built
                            ' below takes only the first iLen characters, which drops the
                            ' terminator slot.
                            DBDEVICEINTERFACE.dbcc_name = New Char(iLen) {}

                            Marshal.PtrToStructure(m.LParam, DBDEVICEINTERFACE)
                            DeviceData = New [String](DBDEVICEINTERFACE.dbcc_name, 0, iLen)
                        ElseIf DBHEADER.dbcc_devicetype = Win32.DBT_DEVTYP_VOLUME Then
                            'Grab the logical volumne data and put it into the device interface class object.
                            DBVOLUME = New DEV_BROADCAST_VOLUME
                            Marshal.PtrToStructure(m.LParam, DBVOLUME)
                            ' The raw bitmask is stored, not a converted letter. Any exception in
                            ' this block is swallowed by the empty Catch, leaving whatever values
                            ' were set before it was thrown.
                            DriveLetter = DBVOLUME.dbcv_unitmask
                        End If
                    Catch

                    End Try
                End If
                ' The WParam code is checked even when parsing failed or was skipped, so the
                ' events still fire, carrying the default data.
                Select Case m.WParam.ToInt32
                    Case DBT_CONFIGCHANGECANCELED
                        'A request to change the current configuration (dock or undock) has been canceled.
                        VB6EventDispatcher.Raise(Me, "ConfigChangeCancelled")
                    Case DBT_CONFIGCHANGED
                        'The current configuration has changed, due to a dock or undock.
                        VB6ConfigChangedEventDispatcher.Raise(Me, "ConfigChanged", 0, 0)
                    Case DBT_QUERYCHANGECONFIG
                        'Permission is requested to change the current configuration (dock or undock).
                        Dim Cancel As Boolean = False
                        ' This follows the same cancel pattern as PowerQuerySuspend: a True Cancel
                        ' after dispatch writes the deny value into m.Result.
                        VB6Utils.DispatchCancelableEvent(Of Boolean)(Me, "QueryChangeConfig", Cancel)
                        If Cancel = True Then
                            m.Result = CType(&H424D5144, IntPtr) 'Deny query
                        End If
                    Case DBT_DEVICEARRIVAL
                        VB6DeviceEventDispatcher.Raise(Me, "DeviceArrival", DBHEADER.dbcc_devicetype, DriveLetter, DeviceData, 0)
                    ' Only the removal-complete code is reported as the removal event.
                    Case DBT_DEVICEREMOVECOMPLETE
                        VB6DeviceEventDispatcher.Raise(Me, "DeviceRemoveComplete", DBHEADER.dbcc_devicetype, DriveLetter, DeviceData, 0)
                    Case DBT_DEVICEQUERYREMOVE
                        Dim CancelRemove As Boolean = False
                        ' CancelRemove is passed as the final argument. When it is True after the
                        ' call, removal is denied. The other arguments come from the parsed
                        ' header, volume mask and interface name.
                        VB6DeviceCancelEventDispatcher.Raise(Me, "DeviceQueryRemove", CType(DBHEADER.dbcc_devicetype, Integer), DriveLetter, CType(DeviceData, String), CType(0, Integer), CancelRemove)
                        If CancelRemove = True Then
                            m.Result = CType(&H424D5144, IntPtr) 'Deny query
                        End If
                    Case DBT_DEVICEQUERYREMOVEFAILED
                        VB6DeviceEventDispatcher.Raise(Me, "DeviceQueryRemoveFailed", DBHEADER.dbcc_devicetype, DriveLetter, DeviceData, 0)
                    Case DBT_DEVICEREMOVEPENDING
                        VB6DeviceEventDispatcher.Raise(Me, "DeviceRemovePending", DBHEADER.dbcc_devicetype, DriveLetter, DeviceData, 0)
                    Case DBT_CUSTOMEVENT
                        ' Only the header's device type is forwarded. The name and numeric
                        ' arguments are fixed at "" and 0, whatever the message carried.
                        VB6DeviceOtherEventDispatcher.Raise(Me, "DeviceOtherEvent", DBHEADER.dbcc_devicetype, "", 0)
                End Select
        End Select
    End Sub

#End Region 'Methods

#Region "Properties"
    ''' <summary>
    ''' This converts the component to the library's VB6Variant through its generic helper, so it
    ''' can be passed where a Variant is expected.
    ''' </summary>
    Public Shared Widening Operator CType(obj As VB6SysInfo) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator


    ''' <summary>
    ''' This is the reverse conversion. The result depends on VB6Variant.ConvertToType for
    ''' VB6SysInfo.
    ''' </summary>
    Public Shared Widening Operator CType(var As VB6Variant) As VB6SysInfo
        Return VB6Variant.ConvertToType(Of VB6SysInfo)(var)
    End Operator


    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ACStatus As Short
        Get
            ' Every read calls GetPowerInfo again, so the value is current but not cached.
            ' Assigning to the property name inside the getter sets its return value.
            Dim tSYSTEM_POWER_STATUS As APIWrappers.SYSTEM_POWER_STATUS = APIWrappers.GetPowerInfo()
            If Not tSYSTEM_POWER_STATUS Is Nothing Then
                ACStatus = tSYSTEM_POWER_STATUS.ACLineStatus
            Else
                ' When power information is unavailable the getter returns 255.
                ACStatus = 255S
            End If
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property BatteryFullTime As Integer
        Get
            Dim tSYSTEM_POWER_STATUS As APIWrappers.SYSTEM_POWER_STATUS = APIWrappers.GetPowerInfo()
            If Not tSYSTEM_POWER_STATUS Is Nothing Then
                BatteryFullTime = tSYSTEM_POWER_STATUS.BatteryFullLifeTime
            Else
                ' -1 is returned when power information is unavailable.
                BatteryFullTime = -1
            End If
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property BatteryLifePercent As Short
        Get
            Dim tSYSTEM_POWER_STATUS As APIWrappers.SYSTEM_POWER_STATUS = APIWrappers.GetPowerInfo()
            If Not tSYSTEM_POWER_STATUS Is Nothing Then
                BatteryLifePercent = tSYSTEM_POWER_STATUS.BatteryLifePercent
            Else
                ' With no power information the getter reports 100 percent rather than an error
                ' value.
                BatteryLifePercent = 100S
            End If
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property BatteryLifeTime As Integer
        Get
            Dim tSYSTEM_POWER_STATUS As APIWrappers.SYSTEM_POWER_STATUS = APIWrappers.GetPowerInfo()
            If Not tSYSTEM_POWER_STATUS Is Nothing Then
                BatteryLifeTime = tSYSTEM_POWER_STATUS.BatteryLifeTime
            Else
                ' As with BatteryFullTime, -1 signals that no power information was obtained.
                BatteryLifeTime = -1
            End If
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property BatteryStatus As Short
        Get
            Dim tSYSTEM_POWER_STATUS As APIWrappers.SYSTEM_POWER_STATUS = APIWrappers.GetPowerInfo()
            If Not tSYSTEM_POWER_STATUS Is Nothing Then
                BatteryStatus = tSYSTEM_POWER_STATUS.BatteryFlag
            Else
                ' With no power information the getter falls back to -1.
                BatteryStatus = -1
            End If
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property OSBuild As Short
        Get
            ' The build number of the running OS is narrowed to Short.
            Return CShort(Environment.OSVersion.Version.Build)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property OSPlatform As Short
        Get
            ' Returns the numeric value of the PlatformID enum.
            Return CShort(Environment.OSVersion.Platform)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property OSVersion As Single
        Get
            ' The minor version is padded to two digits and parsed with en-US, so the dot is
            ' always read as the decimal point whatever the current culture. For example, 6.1
            ' becomes "6.01" → 6.01, and 10.0 becomes "10.00" → 10.
            Return (Single.Parse((Environment.OSVersion.Version.Major).ToString & "." & Environment.OSVersion.Version.Minor.ToString("00"),
                                 System.Globalization.CultureInfo.CreateSpecificCulture("en-US")))
        End Get
    End Property
    '**
    '** ScrollBarSize ReadOnly
    '**
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ScrollBarSize As Single
        Get
            ' The pixel height is converted to twips. For example, 17 pixels at a TwipsPerPixelY
            ' of 15 gives 255.
            Return CSng(SystemInformation.HorizontalScrollBarHeight * SupportMethods.TwipsPerPixelY)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property WorkAreaHeight As Single
        Get
            ' Only the primary screen's working area (excluding taskbars) is used. Vertical sizes
            ' scale by TwipsPerPixelY and horizontal sizes by TwipsPerPixelX.
            Return CSng(Screen.PrimaryScreen.WorkingArea.Height * SupportMethods.TwipsPerPixelY)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property WorkAreaLeft As Single
        Get
            ' Left is a horizontal coordinate, so it scales by TwipsPerPixelX.
            Return CSng(Screen.PrimaryScreen.WorkingArea.Left * SupportMethods.TwipsPerPixelX)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property WorkAreaTop As Single
        Get
            ' Top is a vertical coordinate, so it scales by TwipsPerPixelY.
            Return CSng(Screen.PrimaryScreen.WorkingArea.Top * SupportMethods.TwipsPerPixelY)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property WorkAreaWidth As Single
        Get
            ' Width is horizontal, so it scales by TwipsPerPixelX, like WorkAreaLeft.
            Return CSng(Screen.PrimaryScreen.WorkingArea.Width * SupportMethods.TwipsPerPixelX)
        End Get
    End Property

    ''' <summary>
    ''' This field is Nothing until EndInit finds a parent form. WithEvents ties its CallBackProc to
    ''' the handler above.
    ''' </summary>
    Private WithEvents _subclasser As WindowSubclasser
#End Region 'Properties

#Region "Events"
    ''' <summary>
    ''' The callback passes these event names as strings to the dispatchers, so renaming an event
    ''' means updating the matching literal there too.
    ''' </summary>
    Public Event ConfigChangeCancelled As VB6EventHandler
    Public Event ConfigChanged As VB6ConfigChangedEventHandler
    Public Event DeviceArrival As VB6DeviceEventHandler
    Public Event DeviceOtherEvent As VB6DeviceOtherEventHandler
    ''' <summary>
    ''' This is the only device event whose handler can cancel, by denying the removal query.
    ''' </summary>
    Public Event DeviceQueryRemove As VB6DeviceCancelEventHandler
    Public Event DeviceQueryRemoveFailed As VB6DeviceEventHandler
    Public Event DeviceRemoveComplete As VB6DeviceEventHandler
    Public Event DeviceRemovePending As VB6DeviceEventHandler
    Public Event DevModeChanged As VB6EventHandler
    Public Event DisplayChanged As VB6EventHandler
    ''' <summary>
    ''' This event and QueryChangeConfig share the cancel handler type, which lets the callback deny
    ''' a suspend or configuration change.
    ''' </summary>
    Public Event PowerQuerySuspend As VB6CancelEventHandler
    Public Event PowerResume As VB6EventHandler
    Public Event PowerStatusChanged As VB6EventHandler
    Public Event PowerSuspend As VB6EventHandler
    Public Event QueryChangeConfig As VB6CancelEventHandler
    Public Event SettingChanged As VB6SettingChangedEventHandler
    Public Event SysColorsChanged As VB6EventHandler
    Public Event TimeChanged As VB6EventHandler
#End Region 'Events

End Class
