' Stands in for InetCtlsObjects, the Internet Transfer control that VB6Inet wraps (Inet, IInet and
' their constants). Its transfers are handed on to System.Net: OpenURL fetches at once, Execute
' fetches on a worker thread and raises StateChanged when done.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

Namespace InetCtlsObjects
    ''' <summary>
    ''' Hands every transfer to WebRequest and fills one shared buffer that GetChunk and GetHeader
    ''' read from, reset on each transfer. OpenURL returns the whole body at once. Execute runs the
    ''' transfer on a background thread and posts StateChanged to the caller's
    ''' SynchronizationContext when there is one.
    ''' </summary>
    Public Enum AccessConstants
        icUseDefault = 0
    End Enum

    Public Enum ProtocolConstants
        icDefault = 0
    End Enum

    Public Enum DataTypeConstants
        icString = 0
        icByteArray = 1
    End Enum

    Public Interface IInet
        Sub Execute(URL As Object, Operation As Object, InputData As Object, InputHdrs As Object)
        Function GetChunk(Size As Integer, DataType As DataTypeConstants) As Object
        Function GetHeader(HdrName As Object) As String
        Function OpenURL(URL As Object, DataType As DataTypeConstants) As Object
    End Interface

    Public Class Inet
        Implements IInet

        ' StateChanged values raised: 11 error, 12 response completed.
        Public Event StateChanged(ByVal State As Short)

        Private _data() As Byte = {}
        Private _read As Integer
        Private _headers As WebHeaderCollection
        Private _request As WebRequest

        Public Property AccessType As AccessConstants
        Public Property Document As String = ""
        Public Property Password As String = ""
        Public Property Protocol As ProtocolConstants
        ''' <summary>
        ''' Proxy, AccessType, RemoteHost, RemotePort, Protocol and Document are only stored, never
        ''' read by Transfer. The real control routes through Proxy when AccessType is icNamedProxy.
        ''' </summary>
        Public Property Proxy As String = ""
        Public Property RemoteHost As String = ""
        Public Property RemotePort As Short = 80
        Public Property RequestTimeout As Integer = 60
        Public Property URL As String = ""
        Public Property UserName As String = ""
        Public ReadOnly Property ResponseCode As Integer
        Public ReadOnly Property ResponseInfo As String = ""
        Public ReadOnly Property StillExecuting As Boolean
        ''' <summary>
        ''' Always 0 here, while the real control returns its WinInet handle.
        ''' </summary>
        Public ReadOnly Property hInternet As Integer

        Public Sub Cancel()
            If _request IsNot Nothing Then _request.Abort()
        End Sub

        Public Function OpenURL(URL As Object, DataType As DataTypeConstants) As Object Implements IInet.OpenURL
            Transfer(Arg(URL, Me.URL), "GET", Nothing, "")
            Return GetChunk(0, DataType)
        End Function

        Public Sub Execute(URL As Object, Operation As Object, InputData As Object, InputHdrs As Object) Implements IInet.Execute
            Dim u As String = Arg(URL, Me.URL), op As String = Arg(Operation, "GET")
            Dim body() As Byte = Nothing
            If TypeOf InputData Is Byte() Then body = CType(InputData, Byte()) Else If TypeOf InputData Is String Then body = Encoding.Default.GetBytes(CStr(InputData))
            Dim hdrs As String = Arg(InputHdrs, "")
            Dim context As SynchronizationContext = SynchronizationContext.Current
            _StillExecuting = True
            Dim t As New Thread(Sub()
                                    ' Only 11 and 12 are ever raised, while the real control also
                                    ' reports intermediate states such as connecting and
                                    ' receiving.
                                    Dim state As Short = 12
                                    Try
                                        Transfer(u, op, body, hdrs)
                                    Catch ex As Exception
                                        _ResponseInfo = ex.Message
                                        state = 11
                                    End Try
                                    _StillExecuting = False
                                    If context Is Nothing Then RaiseEvent StateChanged(state) Else context.Post(Sub(o) RaiseEvent StateChanged(state), Nothing)
                                End Sub)
            t.IsBackground = True
            t.Start()
        End Sub

        ' Returns the next Size bytes of the last response (all that is left when Size < 1).
        Public Function GetChunk(Size As Integer, DataType As DataTypeConstants) As Object Implements IInet.GetChunk
            Dim n As Integer = _data.Length - _read
            If Size > 0 AndAlso Size < n Then n = Size
            Dim b(n - 1) As Byte
            Array.Copy(_data, _read, b, 0, n)
            _read += n
            If DataType = DataTypeConstants.icString Then Return Encoding.Default.GetString(b)
            Return b
        End Function

        ' With no name, all header lines of the last response.
        Public Function GetHeader(HdrName As Object) As String Implements IInet.GetHeader
            If _headers Is Nothing Then Return ""
            Dim name As String = Arg(HdrName, "")
            If name = "" Then Return _headers.ToString()
            Return If(_headers(name), "")
        End Function

        Private Shared Function Arg(value As Object, defaultValue As String) As String
            If value Is Nothing OrElse TypeOf value Is Reflection.Missing OrElse CStr(value) = "" Then Return defaultValue
            Return CStr(value)
        End Function

        Private Sub Transfer(address As String, method As String, body() As Byte, hdrs As String)
            Me.URL = address
            Dim req As WebRequest = WebRequest.Create(address)
            _request = req
            req.Method = method
            If RequestTimeout > 0 Then req.Timeout = RequestTimeout * 1000
            If UserName <> "" Then req.Credentials = New NetworkCredential(UserName, Password)
            For Each line As String In hdrs.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim i As Integer = line.IndexOf(":"c)
                If i < 1 Then Continue For
                Dim name As String = line.Substring(0, i).Trim(), value As String = line.Substring(i + 1).Trim()
                If String.Equals(name, "Content-Type", StringComparison.OrdinalIgnoreCase) Then req.ContentType = value Else req.Headers(name) = value
            Next
            If body IsNot Nothing Then
                Using s As Stream = req.GetRequestStream()
                    s.Write(body, 0, body.Length)
                End Using
            End If
            Dim resp As WebResponse
            Try
                resp = req.GetResponse()
            Catch ex As WebException When ex.Response IsNot Nothing
                resp = ex.Response
            End Try
            Using ms As New MemoryStream()
                resp.GetResponseStream().CopyTo(ms)
                resp.Close()
                _data = ms.ToArray()
                _read = 0
                _headers = resp.Headers
                Dim http As HttpWebResponse = TryCast(resp, HttpWebResponse)
                If http IsNot Nothing Then
                    _ResponseCode = CInt(http.StatusCode)
                    _ResponseInfo = http.StatusDescription
                End If
            End Using
        End Sub
    End Class
End Namespace
