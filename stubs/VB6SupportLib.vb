' Stands in for VB6SupportLib.Winsock, the COM host of the Winsock control that VB6Winsock creates
' with CreateObject and drives late-bound. A small working socket over System.Net.Sockets (TCP
' client and server, UDP) that raises its events through the dispatcher handed to Initialize.
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

Namespace VB6SupportLib
    <ProgId("VB6SupportLib.Winsock")>
    Public Class Winsock
        Implements IDisposable

        ' Connections taken by a listener wait here until Accept; Accept may run on another instance.
        Private Shared ReadOnly s_requests As New Dictionary(Of Integer, Socket)
        Private _dispatcher As Object
        Private _context As SynchronizationContext
        Private _socket As Socket
        Private _listener As Socket
        Private ReadOnly _buffer As New List(Of Byte)
        ' 0 closed, 1 open, 2 listening, 6 connecting, 7 connected, 8 closing, 9 error
        Private _state As Short

        ' The protocol constants (0 TCP, 1 UDP) are VBLibrary.MSWinsockLib's; the value arrives late-bound.
        Private Const UdpProtocol As Integer = 1
        Public Property Protocol As Integer
        Public Property LocalPort As Integer
        Public Property RemoteHost As String = ""
        Public Property RemotePort As Integer
        Public ReadOnly Property RemoteHostIP As String = ""

        Public Sub Initialize(dispatcher As Object)
            _dispatcher = dispatcher
            _context = SynchronizationContext.Current
        End Sub

        ''' <summary>
        ''' Empty in this stub. The Winsock control's AboutBox shows its About dialog.
        ''' </summary>
        Public Sub AboutBox()
        End Sub

        Public ReadOnly Property State As Short
            Get
                Return _state
            End Get
        End Property

        Public ReadOnly Property BytesReceived As Integer
            Get
                SyncLock _buffer
                    Return _buffer.Count
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property LocalHostName As String
            Get
                Return Dns.GetHostName()
            End Get
        End Property

        Public ReadOnly Property LocalIP As String
            Get
                Try
                    Return Dns.GetHostAddresses(Dns.GetHostName()).First(Function(a) a.AddressFamily = AddressFamily.InterNetwork).ToString()
                Catch
                    Return IPAddress.Loopback.ToString()
                End Try
            End Get
        End Property

        Public ReadOnly Property SocketHandle As Integer
            Get
                Dim s As Socket = If(_socket, _listener)
                Return If(s Is Nothing, -1, s.Handle.ToInt32())
            End Get
        End Property

        ''' <summary>
        ''' The localIP argument is ignored, and every later bind uses IPAddress.Any. The Winsock
        ''' control's Bind uses localIP to choose the network adapter to bind to.
        ''' </summary>
        Public Sub Bind(Optional localPort As Object = -1, Optional localIP As Object = -1)
            If CInt(localPort) <> -1 Then Me.LocalPort = CInt(localPort)
            If Protocol = UdpProtocol Then OpenUdp()
        End Sub

        Public Sub Listen()
            _listener = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            _listener.Bind(New IPEndPoint(IPAddress.Any, LocalPort))
            _listener.Listen(5)
            LocalPort = CType(_listener.LocalEndPoint, IPEndPoint).Port
            _state = 2
            Dim l As Socket = _listener
            Start(Sub()
                      Try
                          Do
                              Dim c As Socket = l.Accept()
                              Dim id As Integer = c.Handle.ToInt32()
                              SyncLock s_requests
                                  s_requests(id) = c
                              End SyncLock
                              Raise(Sub() _dispatcher.DispatchEvent("ConnectionRequest", id))
                          Loop
                      Catch ex As Exception
                          If l Is _listener Then Fail(ex)
                      End Try
                  End Sub)
        End Sub

        Public Sub Accept(requestID As Integer)
            Dim c As Socket
            SyncLock s_requests
                c = s_requests(requestID)
                s_requests.Remove(requestID)
            End SyncLock
            Connected(c)
        End Sub

        Public Sub Connect(Optional remoteHost As String = "", Optional remotePort As Integer = -1)
            If remoteHost <> "" Then Me.RemoteHost = remoteHost
            If remotePort <> -1 Then Me.RemotePort = remotePort
            If Protocol = UdpProtocol Then OpenUdp() : Return
            Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            If LocalPort <> 0 Then s.Bind(New IPEndPoint(IPAddress.Any, LocalPort))
            _socket = s
            _state = 6
            Dim host As String = Me.RemoteHost, port As Integer = Me.RemotePort
            Start(Sub()
                      Try
                          s.Connect(Resolve(host), port)
                      Catch ex As Exception
                          If s Is _socket Then Fail(ex)
                          Return
                      End Try
                      Connected(s)
                      Raise(Sub() _dispatcher.DispatchEvent0("ConnectEvent6"))
                  End Sub)
        End Sub

        Public Sub Close()
            Dim s As Socket = _socket, l As Socket = _listener
            _socket = Nothing
            _listener = Nothing
            _state = 0
            If s IsNot Nothing Then s.Close()
            If l IsNot Nothing Then l.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Private Sub Connected(s As Socket)
            _socket = s
            _state = 7
            Dim r As IPEndPoint = CType(s.RemoteEndPoint, IPEndPoint)
            _RemoteHostIP = r.Address.ToString()
            RemotePort = r.Port
            LocalPort = CType(s.LocalEndPoint, IPEndPoint).Port
            Start(Sub() Receive(s))
        End Sub

        Private Sub OpenUdp()
            If _socket IsNot Nothing Then Return
            Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
            s.Bind(New IPEndPoint(IPAddress.Any, LocalPort))
            LocalPort = CType(s.LocalEndPoint, IPEndPoint).Port
            _socket = s
            _state = 1
            Start(Sub() Receive(s))
        End Sub

        Private Sub Receive(s As Socket)
            Dim buf(8191) As Byte
            Try
                Do
                    Dim n As Integer
                    If s.SocketType = SocketType.Dgram Then
                        Dim ep As EndPoint = New IPEndPoint(IPAddress.Any, 0)
                        n = s.ReceiveFrom(buf, ep)
                        _RemoteHostIP = CType(ep, IPEndPoint).Address.ToString()
                        RemotePort = CType(ep, IPEndPoint).Port
                        ' Each datagram is one DataArrival, alone in the buffer when its event runs.
                        Dim datagram() As Byte = buf.Take(n).ToArray()
                        Raise(Sub()
                                  SyncLock _buffer
                                      _buffer.Clear()
                                      _buffer.AddRange(datagram)
                                  End SyncLock
                                  _dispatcher.DispatchEvent("DataArrival", datagram.Length)
                              End Sub)
                        Continue Do
                    Else
                        n = s.Receive(buf)
                        If n = 0 Then
                            If s Is _socket Then
                                _state = 8
                                Raise(Sub() _dispatcher.DispatchEvent0("CloseEvent6"))
                            End If
                            Return
                        End If
                    End If
                    Dim total As Integer
                    SyncLock _buffer
                        _buffer.AddRange(buf.Take(n))
                        total = _buffer.Count
                    End SyncLock
                    Raise(Sub() _dispatcher.DispatchEvent("DataArrival", total))
                Loop
            Catch ex As Exception
                If s Is _socket Then Fail(ex)
            End Try
        End Sub

        Private Sub Send(data() As Byte)
            If Protocol = UdpProtocol Then
                OpenUdp()
                _socket.SendTo(data, New IPEndPoint(Resolve(RemoteHost), RemotePort))
            ElseIf _state <> 7 Then
                Throw New InvalidOperationException("Wrong protocol or connection state for the requested transaction or request")
            Else
                _socket.Send(data)
            End If
            Raise(Sub()
                      ' SendProgress is raised only once, after the send has finished, with the
                      ' whole length sent and 0 bytes remaining. The Winsock control can raise it
                      ' several times while data is still being sent.
                      _dispatcher.DispatchEvent2("SendProgress", data.Length, 0)
                      _dispatcher.DispatchEvent0("SendComplete")
                  End Sub)
        End Sub

        ' Takes up to count bytes (all when count < 1) from the receive buffer; keep leaves them there.
        Private Function Take(count As Integer, keep As Boolean) As Byte()
            SyncLock _buffer
                If count < 1 OrElse count > _buffer.Count Then count = _buffer.Count
                Dim b() As Byte = _buffer.GetRange(0, count).ToArray()
                If Not keep Then _buffer.RemoveRange(0, count)
                Return b
            End SyncLock
        End Function

        Private Function Fixed(size As Integer, keep As Boolean) As Byte()
            Dim b() As Byte = Take(size, keep)
            ReDim Preserve b(size - 1)
            Return b
        End Function

        Private Shared Function Resolve(host As String) As IPAddress
            Dim a As IPAddress = Nothing
            If IPAddress.TryParse(host, a) Then Return a
            Return Dns.GetHostAddresses(host).First(Function(x) x.AddressFamily = AddressFamily.InterNetwork)
        End Function

        Private Shared Sub Start(work As ThreadStart)
            Dim t As New Thread(work)
            t.IsBackground = True
            t.Start()
        End Sub

        ' Events go to the thread that created the control when it has a synchronization context.
        Private Sub Raise(e As Action)
            If _dispatcher Is Nothing Then Return
            If _context Is Nothing Then e() Else _context.Post(Sub(o) e(), Nothing)
        End Sub

        Private Sub Fail(ex As Exception)
            _state = 9
            Dim se As SocketException = TryCast(ex, SocketException)
            Dim number As Short = CShort(If(se Is Nothing, 40006, CInt(se.SocketErrorCode)))
            Raise(Sub()
                      Dim description As String = ex.Message, cancel As Boolean = False
                      _dispatcher.DispatchErrorEvent("Error", number, description, number, "Winsock", "", 0, cancel)
                  End Sub)
        End Sub

        Public Sub SendData_Byte(data As Byte)
            Send({data})
        End Sub
        Public Sub SendData_ByteArr(data() As Byte)
            Send(data)
        End Sub
        Public Sub SendData_Int(data As Short)
            Send(BitConverter.GetBytes(data))
        End Sub
        Public Sub SendData_Lng(data As Integer)
            Send(BitConverter.GetBytes(data))
        End Sub
        Public Sub SendData_Sng(data As Single)
            Send(BitConverter.GetBytes(data))
        End Sub
        Public Sub SendData_Dbl(data As Double)
            Send(BitConverter.GetBytes(data))
        End Sub
        Public Sub SendData_Date(data As Date)
            Send(BitConverter.GetBytes(data.ToOADate()))
        End Sub
        Public Sub SendData_Str(data As String)
            Send(Encoding.Default.GetBytes(data))
        End Sub

        Public Sub GetData_Byte(ByRef data As Byte, typ As Short, maxLen As Integer)
            data = Fixed(1, False)(0)
        End Sub
        Public Sub GetData_ByteArr(ByRef data() As Byte, typ As Short, maxLen As Integer)
            data = Take(maxLen, False)
        End Sub
        Public Sub GetData_Int(ByRef data As Short, typ As Short, maxLen As Integer)
            data = BitConverter.ToInt16(Fixed(2, False), 0)
        End Sub
        Public Sub GetData_Lng(ByRef data As Integer, typ As Short, maxLen As Integer)
            data = BitConverter.ToInt32(Fixed(4, False), 0)
        End Sub
        Public Sub GetData_Sng(ByRef data As Single, typ As Short, maxLen As Integer)
            data = BitConverter.ToSingle(Fixed(4, False), 0)
        End Sub
        Public Sub GetData_Dbl(ByRef data As Double, typ As Short, maxLen As Integer)
            data = BitConverter.ToDouble(Fixed(8, False), 0)
        End Sub
        Public Sub GetData_Date(ByRef data As Date, typ As Short, maxLen As Integer)
            data = Date.FromOADate(BitConverter.ToDouble(Fixed(8, False), 0))
        End Sub
        Public Sub GetData_Str(ByRef data As String, typ As Short, maxLen As Integer)
            data = Encoding.Default.GetString(Take(maxLen, False))
        End Sub

        Public Sub PeekData_Byte(ByRef data As Byte, typ As Short, maxLen As Integer)
            data = Fixed(1, True)(0)
        End Sub
        Public Sub PeekData_ByteArr(ByRef data() As Byte, typ As Short, maxLen As Integer)
            data = Take(maxLen, True)
        End Sub
        Public Sub PeekData_Int(ByRef data As Short, typ As Short, maxLen As Integer)
            data = BitConverter.ToInt16(Fixed(2, True), 0)
        End Sub
        Public Sub PeekData_Lng(ByRef data As Integer, typ As Short, maxLen As Integer)
            data = BitConverter.ToInt32(Fixed(4, True), 0)
        End Sub
        Public Sub PeekData_Sng(ByRef data As Single, typ As Short, maxLen As Integer)
            data = BitConverter.ToSingle(Fixed(4, True), 0)
        End Sub
        Public Sub PeekData_Dbl(ByRef data As Double, typ As Short, maxLen As Integer)
            data = BitConverter.ToDouble(Fixed(8, True), 0)
        End Sub
        Public Sub PeekData_Date(ByRef data As Date, typ As Short, maxLen As Integer)
            data = Date.FromOADate(BitConverter.ToDouble(Fixed(8, True), 0))
        End Sub
        Public Sub PeekData_Str(ByRef data As String, typ As Short, maxLen As Integer)
            data = Encoding.Default.GetString(Take(maxLen, True))
        End Sub
    End Class
End Namespace
