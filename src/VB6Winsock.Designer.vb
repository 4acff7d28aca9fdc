<System.ComponentModel.DefaultEvent("Error"), _
 System.Drawing.ToolboxBitmap(GetType(System.Diagnostics.Process)), _
 System.ComponentModel.ToolboxItem(True), _
 VB6Object("MSWinsockLib.Winsock", AlternateName:="MSWinsock.Winsock.1", DefaultMember:="RemoteHost", DependsOnComClasses:="VB6SupportLib.Winsock", IgnoreMembers:="Left|Top", TranslateEvents:="Close=CloseEvent6,Connect=ConnectEvent6")> _
Public Class VB6Winsock
    Inherits VB6Component

    Private _control As Object
    Private _eventDispatcher As VB6OcxEventDispatcher

    Public Sub New()
        _eventDispatcher = New VB6OcxEventDispatcher(Me)
        _control = CreateObject("VB6SupportLib.Winsock")

        _control.Initialize(_eventDispatcher)
    End Sub

    Public Sub AboutBox()
        _control.AboutBox()
    End Sub

    Public Sub Accept(requestID As Integer)
        _control.Accept(requestID)
    End Sub

    Public Sub Bind(Optional LocalPort As Integer = -1, Optional LocalIP As Integer = -1)
        _control.Bind(LocalPort, LocalIP)
    End Sub

    Public Sub Close()
        _control.Close()
    End Sub

    Public Sub Connect(Optional RemoteHost As String = "", Optional RemotePort As Integer = -1)
        _control.Connect(RemoteHost, RemotePort)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            _control.Dispose()
        Catch
        Finally
            _control = Nothing
            _eventDispatcher = Nothing
        End Try

        MyBase.Dispose(disposing)
    End Sub

    Public Sub GetData(ByRef data As Object, Optional typ As Short = -1, Optional maxLen As Integer = -1)
        If data Is Nothing Then data = DefaultBuffer(typ)
        If TypeOf data Is Byte Then
            Dim d As Byte = data

            _control.GetData_Byte(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is Byte() Then
            Dim d() As Byte = data

            _control.GetData_ByteArr(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is Short Then
            Dim d As Short = data

            _control.GetData_Int(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is Integer Then
            Dim d As Integer = data

            _control.GetData_Lng(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is Single Then
            Dim d As Single = data

            _control.GetData_Sng(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is Double Then
            Dim d As Double = data

            _control.GetData_Dbl(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is Date Then
            Dim d As Date = data

            _control.GetData_Date(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is String Then
            Dim d As String = data

            _control.GetData_Str(d, typ, maxLen)

            data = d


        Else
            Throw New ArgumentException("Unsupported data type")
        End If
    End Sub

    Public Sub Listen()
        _control.Listen()
    End Sub

    Private Shared Function DefaultBuffer(typ As Short) As Object
        Select Case typ
            Case VariantType.Byte : Return CByte(0)
            Case VariantType.Array Or VariantType.Byte : Return New Byte() {}
            Case VariantType.Short : Return CShort(0)
            Case VariantType.Integer : Return 0
            Case VariantType.Single : Return 0.0F
            Case VariantType.Double : Return 0.0R
            Case VariantType.Date : Return Date.MinValue
            Case Else : Return ""
        End Select
    End Function

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Winsock
        Return VB6Variant.ConvertToType(Of VB6Winsock)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As VB6Winsock) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6Winsock)(obj)
    End Operator

    Public Sub PeekData(ByRef data As Object, Optional typ As Short = -1, Optional maxLen As Integer = -1)
        If data Is Nothing Then data = DefaultBuffer(typ)
        If TypeOf data Is Byte Then
            Dim d As Byte = data

            _control.PeekData_Byte(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is Byte() Then
            Dim d() As Byte = data

            _control.PeekData_ByteArr(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is Short Then
            Dim d As Short = data

            _control.PeekData_Int(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is Integer Then
            Dim d As Integer = data

            _control.PeekData_Lng(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is Single Then
            Dim d As Single = data

            _control.PeekData_Sng(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is Double Then
            Dim d As Double = data

            _control.PeekData_Dbl(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is Date Then
            Dim d As Date = data

            _control.PeekData_Date(d, typ, maxLen)

            data = d
        ElseIf TypeOf data Is String Then
            Dim d As String = data

            _control.PeekData_Str(d, typ, maxLen)

            data = d


        Else
            Throw New ArgumentException("Unsupported data type")
        End If
    End Sub

    Public Sub SendData(data As Byte)
        _control.SendData_Byte(data)
    End Sub

    Public Sub SendData(data As Date)
        _control.SendData_Date(data)
    End Sub

    Public Sub SendData(data As Double)
        _control.SendData_Dbl(data)
    End Sub

    Public Sub SendData(data As Short)
        _control.SendData_Int(data)
    End Sub

    Public Sub SendData(data As Integer)
        _control.SendData_Lng(data)
    End Sub

    Public Sub SendData(data As Object)
        If TypeOf data Is Byte Then
            SendData(CByte(data))
        ElseIf TypeOf data Is Short Then
            SendData(CShort(data))
        ElseIf TypeOf data Is Integer Then
            SendData(CInt(data))
        ElseIf TypeOf data Is Single Then
            SendData(CSng(data))
        ElseIf TypeOf data Is Double Then
            SendData(CDbl(data))
        ElseIf TypeOf data Is Date Then
            SendData(CDate(data))
        ElseIf TypeOf data Is String Then
            SendData(CStr(data))
        ElseIf TypeOf data Is Byte() Then
            SendData(CType(data, Byte()))
        Else
            Throw New ArgumentException("Unsupported data type")
        End If
    End Sub

    Public Sub SendData(data As Single)
        _control.SendData_Sng(data)
    End Sub

    Public Sub SendData(data As String)
        _control.SendData_Str(data)
    End Sub

    Public Sub SendData(data() As Byte)
        _control.SendData_ByteArr(data)
    End Sub

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property BytesReceived As Integer
        Get
            Return _control.BytesReceived
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property LocalHostName As String
        Get
            Return _control.LocalHostName
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property LocalIP As String
        Get
            Return _control.LocalIP
        End Get
    End Property

    <System.ComponentModel.Category("Behavior"), _
     System.ComponentModel.DefaultValue(0)> _
    Public Property LocalPort As Integer
        Get
            Return _control.LocalPort
        End Get
        Set(value As Integer)
            _control.LocalPort = value
        End Set
    End Property

    <System.ComponentModel.Category("Behavior"), _
     System.ComponentModel.DefaultValue(0)> _
    Public Property Protocol As MSWinsockLib.ProtocolConstants
        Get
            Return _control.Protocol
        End Get
        Set(value As MSWinsockLib.ProtocolConstants)
            _control.Protocol = value
        End Set
    End Property

    <System.ComponentModel.Category("Behavior"), _
     System.ComponentModel.DefaultValue("")> _
    Public Property RemoteHost As String
        Get
            Return _control.RemoteHost
        End Get
        Set(value As String)
            _control.RemoteHost = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property RemoteHostIP As String
        Get
            Return _control.RemoteHostIP
        End Get
    End Property

    <System.ComponentModel.Category("Behavior"), _
     System.ComponentModel.DefaultValue(0)> _
    Public Property RemotePort As Integer
        Get
            Return _control.RemotePort
        End Get
        Set(value As Integer)
            _control.RemotePort = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SocketHandle As Integer
        Get
            Return _control.SocketHandle
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property State As Short
        Get
            Return _control.State
        End Get
    End Property

    Public Event CloseEvent6 As Events.VB6EventHandler
    Public Event ConnectEvent6 As Events.VB6EventHandler
    Public Event ConnectionRequest As Events.VB6IntegerEventHandler
    Public Event DataArrival As Events.VB6IntegerEventHandler
    Public Event [Error] As VB6WinsockErrorEventHandler
    Public Event SendComplete As Events.VB6EventHandler
    Public Event SendProgress As VB6WinsockSendProgressEventHandler
End Class
