' Wraps the InetCtlsObjects.Inet object as a component, forwarding each property straight to the
' wrapped object so that all state lives there. Methods call through the IInet interface and
' replace each Nothing optional argument with Missing.Value, so the object treats that argument as
' omitted. The wrapped object's StateChanged notifications come back through a WithEvents handler
' and are re-raised as this component's StateChanged.
Imports System.ComponentModel

''' <summary>
''' Provide access to HTTP (Hypertext Transfer Protocol) and FTP (File Transfer Protocol). 
''' </summary>
<DefaultEvent("StateChanged")> _
<ToolboxBitmap(GetType(System.Windows.Forms.WebBrowser))> _
<ToolboxItem(True)> _
<VB6Object("InetCtlsObjects.Inet", _
           AlternateName:="InetCtls.Inet.1", _
           TypeLibrary:="InetCtlsObjects", _
           IgnoreMembers:="Left|Top", _
           DependsOnAssemblies:="InetCtlsObjects.dll", _
           DefaultMember:="URL")> _
Public Class VB6Inet
    Inherits VB6Component

    ''' <summary>
    ''' Because _control is declared WithEvents, assigning it here also connects
    ''' Control_StateChanged.
    ''' </summary>
    Public Sub New()
        _control = New InetCtlsObjects.Inet()
    End Sub

#Region "Public Interfaces"
    ''' <summary>
    ''' DefaultValue serves only the designer's serialization check; the getter always returns
    ''' whatever the wrapped object currently holds.
    ''' </summary>
    <Category("Behavior"), DefaultValue(InetCtlsObjects.AccessConstants.icUseDefault)> _
            Public Property AccessType() As InetCtlsObjects.AccessConstants
                Get
                    Return _control.AccessType
                End Get
                Set(ByVal Value As InetCtlsObjects.AccessConstants)
                    _control.AccessType = Value
                End Set
            End Property


    <Category("Behavior"), DefaultValue("")> _
            Public Property Document() As String
                Get
                    Return _control.Document
                End Get
                Set(ByVal Value As String)
                    _control.Document = Value
                End Set
            End Property


    ''' <summary>
    ''' A read-only runtime value, hidden from the designer and never serialized.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
            Public ReadOnly Property hInternet() As Integer
                Get
                    Return _control.hInternet
                End Get
            End Property


    ''' <summary>
    ''' The value is kept only inside the wrapped object; this class stores no copy.
    ''' </summary>
    <Category("Behavior"), DefaultValue("")> _
            Public Property Password() As String
                Get
                    Return _control.Password
                End Get
                Set(ByVal Value As String)
                    _control.Password = Value
                End Set
            End Property


    <Category("Behavior"), DefaultValue(InetCtlsObjects.ProtocolConstants.icDefault)> _
            Public Property Protocol() As InetCtlsObjects.ProtocolConstants
                Get
                    Return _control.Protocol
                End Get
                Set(ByVal Value As InetCtlsObjects.ProtocolConstants)
                    _control.Protocol = Value
                End Set
            End Property


    <Category("Behavior"), DefaultValue("")> _
            Public Property Proxy() As String
                Get
                    Return _control.Proxy
                End Get
                Set(ByVal Value As String)
                    _control.Proxy = Value
                End Set
            End Property


    <Category("Behavior"), DefaultValue("")> _
            Public Property RemoteHost() As String
                Get
                    Return _control.RemoteHost
                End Get
                Set(ByVal Value As String)
                    _control.RemoteHost = Value
                End Set
            End Property


    ''' <summary>
    ''' The default is written as a Short so that it has the property's own type; an Integer 80
    ''' would not compare equal to the Short value, and the designer would always serialize the
    ''' port.
    ''' </summary>
    <Category("Behavior"), DefaultValue(CShort(80))> _
            Public Property RemotePort() As Short
                Get
                    Return _control.RemotePort
                End Get
                Set(ByVal Value As Short)
                    _control.RemotePort = Value
                End Set
            End Property


    <Category("Behavior"), DefaultValue(60)> _
            Public Property RequestTimeout() As Integer
                Get
                    Return _control.RequestTimeout
                End Get
                Set(ByVal Value As Integer)
                    _control.RequestTimeout = Value
                End Set
            End Property


    ''' <summary>
    ''' The result of the last request, read from the wrapped object and never serialized.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
            Public ReadOnly Property ResponseCode() As Integer
                Get
                    Return _control.ResponseCode
                End Get
            End Property


    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
            Public ReadOnly Property ResponseInfo() As String
                Get
                    Return _control.ResponseInfo
                End Get
            End Property


    ''' <summary>
    ''' Reports whether the wrapped object is still busy with a request.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
            Public ReadOnly Property StillExecuting() As Boolean
                Get
                    Return _control.StillExecuting
                End Get
            End Property


    ''' <summary>
    ''' URL is the default member named in the VB6Object attribute, so VB6-style bare references
    ''' resolve to it.
    ''' </summary>
    <Category("Behavior"), DefaultValue(""), Localizable(True)> _
                Public Property URL() As String
                Get
                    Return _control.URL
                End Get
                Set(ByVal Value As String)
                    _control.URL = Value
                End Set
            End Property


    <Category("Behavior"), DefaultValue("")> _
            Public Property UserName() As String
                Get
                    Return _control.UserName
                End Get
                Set(ByVal Value As String)
                    _control.UserName = Value
                End Set
            End Property


    Public Sub Cancel()
        _control.Cancel()
    End Sub

    ''' <summary>
    ''' Each omitted argument becomes Missing.Value, so that a call such as Execute(, "GET") passes
    ''' the URL as omitted rather than as a null value. The cast to IInet reaches the interface's
    ''' Execute method.
    ''' </summary>
    Public Sub Execute(Optional ByVal URL As Object = Nothing, Optional ByVal Operation As Object = Nothing, Optional ByVal InputData As Object = Nothing, Optional ByVal InputHdrs As Object = Nothing)
        If (URL Is Nothing) Then
            URL = System.Reflection.Missing.Value
        End If
        If (Operation Is Nothing) Then
            Operation = System.Reflection.Missing.Value
        End If
        If (InputData Is Nothing) Then
            InputData = System.Reflection.Missing.Value
        End If
        If (InputHdrs Is Nothing) Then
            InputHdrs = System.Reflection.Missing.Value
        End If
        CType(_control, InetCtlsObjects.IInet).Execute(URL, Operation, InputData, InputHdrs)
    End Sub

    ''' <summary>
    ''' Size and DataType pass through unchanged, and DataType defaults to icString.
    ''' </summary>
    Public Function GetChunk(ByVal Size As Integer, Optional ByVal [DataType] As InetCtlsObjects.DataTypeConstants = InetCtlsObjects.DataTypeConstants.icString) As Object
        Return CType(_control, InetCtlsObjects.IInet).GetChunk([Size], [DataType])
    End Function

    ''' <summary>
    ''' With no header name the call is made with Missing.Value in its place.
    ''' </summary>
    Public Function GetHeader(Optional ByVal HdrName As Object = Nothing) As String
        If (HdrName Is Nothing) Then
            HdrName = System.Reflection.Missing.Value
        End If
        Return CType(_control, InetCtlsObjects.IInet).GetHeader(HdrName)
    End Function

    ''' <summary>
    ''' A missing URL is passed as Missing.Value; DataType defaults to icString.
    ''' </summary>
    Public Function OpenURL(Optional ByVal URL As Object = Nothing, Optional ByVal [DataType] As InetCtlsObjects.DataTypeConstants = InetCtlsObjects.DataTypeConstants.icString) As Object
        If (URL Is Nothing) Then
            URL = System.Reflection.Missing.Value
        End If
        Return CType(_control, InetCtlsObjects.IInet).OpenURL(URL, [DataType])
    End Function

    ''' <summary>
    ''' Raised by name through the dispatcher in Control_StateChanged, never directly in this class.
    ''' </summary>
    Public Event StateChanged As VBLibrary.Events.VB6ShortEventHandler
#End Region

#Region "Extensions"

    ''' <summary>
    ''' Both conversions delegate to VB6Variant helpers so the control can be passed as or unpacked
    ''' from a VB6Variant.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal obj As VB6Inet) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Inet
        Return VB6Variant.ConvertToType(Of VB6Inet)(var)
    End Operator

#End Region

#Region "Event Delegates"

    ''' <summary>
    ''' Runs whenever the wrapped object raises StateChanged, and passes the state value on
    ''' unchanged with this component as the sender.
    ''' </summary>
    Private Sub Control_StateChanged(ByVal state As Short) Handles _control.StateChanged
        VBLibrary.Events.VB6ShortEventDispatcher.Raise(Me, "StateChanged", state)
    End Sub

#End Region
    ''' <summary>
    ''' The Handles clause on Control_StateChanged requires this field to be WithEvents, and only
    ''' the constructor assigns it.
    ''' </summary>
    Private WithEvents _control As InetCtlsObjects.Inet

End Class
