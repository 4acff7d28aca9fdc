Imports System.Data
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

' Jobs 19 (data controls and binding) and 20 (communication controls).
Public Class DataAndCommunicationTests

    ' Pumps messages until done() or 10 s pass, so events posted by the socket threads arrive.
    Private Shared Function WaitFor(done As Func(Of Boolean)) As Boolean
        ' The deadline is fixed once on entry, so the wait lasts about 10 seconds at most; the 5
        ' ms sleep keeps the loop from spinning between pumps.
        Dim until As Date = Now.AddSeconds(10)
        Do Until done() OrElse Now > until
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
        ' done() is asked once more after the loop, so a condition met on the last pump still
        ' counts; False means the deadline passed first.
        Return done()
    End Function

    ' A ported form's designer code hands each component its form, as the events go through it.
    Private Shared Sub Sited(form As VB6Form, ParamArray components() As VB6Component)
        For Each c In components
            c.ParentForm = form
        Next
    End Sub

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system choose an unused loopback port. It is read back from
        ' LocalEndpoint and the listener is stopped, so nothing listens on the returned port.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    Private Shared Function NewRecordset() As ADODB.Recordset
        ' The recordset has no connection or source: the fields appended before Open define its
        ' columns, and Open without arguments gives an empty in-memory set to add rows to.
        Dim rs As New ADODB.Recordset
        rs.Fields.Append("Name", 200)
        rs.Fields.Append("Price", 5)
        rs.Fields.Append("When", 7)
        rs.Fields.Append("Code", 200)
        rs.Open()
        ' Each row holds values in the order Name, Price, When, Code. The dates carry 250 and 750
        ' milliseconds so the date checks show that sub-second parts survive binding.
        For Each row In {New Object() {"Pen", 1.5, New Date(2021, 3, 15, 8, 30, 5, 250), "1234"}, New Object() {"Ink", 2.25, New Date(2022, 7, 4, 17, 45, 30, 750), "5678"}}
            rs.AddNew()
            rs.Fields("Name").Value = row(0)
            rs.Fields("Price").Value = row(1)
            rs.Fields("When").Value = row(2)
            rs.Fields("Code").Value = row(3)
            rs.Update()
        Next
        ' MoveFirst puts the cursor on the "Pen" row, which callers expect to see first.
        rs.MoveFirst()
        Return rs
    End Function

    <Fact>
    Public Sub BoundTextBoxesFollowAdoRecordsetAndWriteBack()
        RunInMessageLoop(
            Sub()
                Using form As New VB6Form
                    ' changes counts the picker's Change events, to show that binding and moving
                    ' between records raise none.
                    Dim name As New VB6TextBox, price As New VB6TextBox, dtp As New VB6DTPicker, changes As Integer
                    Dim mask As New VB6MaskEdBox With {.Mask = "##-##", .PromptInclude = False}
                    form.Controls.Add(name)
                    form.Controls.Add(price)
                    form.Controls.Add(dtp)
                    form.Controls.Add(mask)
                    form.Show()
                    Dim rs As ADODB.Recordset = NewRecordset()
                    ' The handler is attached before DataSource is set, so the zero check later
                    ' covers both the initial load and the MoveNext.
                    AddHandler dtp.Change, Sub() changes += 1
                    dtp.DataField = "When"
                    dtp.DataSource = rs
                    mask.DataField = "Code"
                    mask.DataSource = rs
                    Assert.Equal(New Date(2021, 3, 15, 8, 30, 5, 250), CDate(dtp.Value))
                    name.DataField = "Name"
                    name.DataSource = rs
                    ' DataFormat is set before DataSource so the first value shown is already
                    ' formatted: the Double 1.5 appears as "1.50" through "0.00".
                    price.DataFormat = New VB6StdDataFormat With {.Type = StdFormat.FormatType.fmtCustom, .Format = "0.00"}
                    price.DataField = "Price"
                    price.DataSource = rs
                    Assert.Equal("Pen", name.Text)
                    Assert.Equal("1.50", price.Text)
                    ' Moving the shared recordset updates every control bound to it, the date
                    ' picker included, without any call on the controls.
                    rs.MoveNext()
                    Assert.Equal("Ink", name.Text)
                    Assert.Equal("2.25", price.Text)
                    Assert.Equal(New Date(2022, 7, 4, 17, 45, 30, 750), CDate(dtp.Value))
                    Assert.Equal(0, changes)
                    ' These edits only change the controls; they reach the recordset when it
                    ' leaves the record, which MovePrevious does here.
                    name.Text = "Ink2"
                    mask.Text = "43-21"
                    rs.MovePrevious()
                    Assert.Equal("Pen", name.Text)
                    ' Returning to the second row shows the stored "Ink2", so the text comes from
                    ' the write-back rather than from the text box keeping its own text.
                    rs.MoveNext()
                    Assert.Equal("Ink2", rs.Fields("Name").Value)
                    Assert.Equal("Ink2", name.Text)
                    ' Without prompts included, the field gets the text without the mask's literals.
                    Assert.Equal("4321", rs.Fields("Code").Value)
                    form.Close()
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub StdDataFormatFormatsAndUnformatsBooleans()
        ' Each of TrueValue, FalseValue and NullValue is both what FormatValue produces and what
        ' UnformatValue recognises.
        Dim f As New VB6StdDataFormat With {.Type = StdFormat.FormatType.fmtBoolean, .TrueValue = "Yes", .FalseValue = "No", .NullValue = "-"}
        Assert.Equal("Yes", f.FormatValue(Nothing, True))
        ' A numeric 0 formats as the false text, not only the Boolean False.
        Assert.Equal("No", f.FormatValue(Nothing, 0))
        Assert.Equal("-", f.FormatValue(Nothing, DBNull.Value))
        Assert.Equal(False, f.UnformatValue(Nothing, "No"))
        Assert.Equal(DBNull.Value, f.UnformatValue(Nothing, "-"))
        f.Type = StdFormat.FormatType.fmtCheckbox
        ' With the checkbox type, Nothing maps to the grayed state, and the checked constant
        ' unformats to True.
        Assert.Equal(VBRUN.CheckBoxConstants.vbGrayed, f.FormatValue(Nothing, Nothing))
        Assert.Equal(True, f.UnformatValue(Nothing, VBRUN.CheckBoxConstants.vbChecked))
        ' The picture type is refused when Type is assigned, before any formatting.
        Assert.ThrowsAny(Of Exception)(Sub() f.Type = StdFormat.FormatType.fmtPicture)
    End Sub

    ' A user's click on a data control's Next button (the third of its four, 25 pixels wide).
    Private Shared Sub ClickNext(data As Control)
        Dim p = data.PointToScreen(New Point(data.ClientSize.Width - 37, data.ClientSize.Height \ 2))
        ' The x offset is measured from the right edge. The last two 25-pixel buttons span
        ' Width-50 to Width, so Next runs from Width-50 to Width-25 and Width-37 is near its
        ' centre. The y value is the vertical middle. PointToScreen converts the point because
        ' xdotool works in screen coordinates.
        Using x = Process.Start(New ProcessStartInfo("timeout", $"20 xdotool mousemove {p.X} {p.Y} click 1") With {.UseShellExecute = False})
            ' Waiting for exit only ensures the click was sent; the control reacts through the
            ' message loop, hence the WaitFor after each click.
            x.WaitForExit()
        End Using
    End Sub

    <Fact>
    Public Sub DataControlOpensByDatabaseNameWritesBackAndMovesOnAnAssignedRecordset()
        ' A new file name per run keeps a run from opening an earlier database.
        Dim file = "datactl" & Guid.NewGuid().ToString("N") & ".mdb"
        Dim db As DAODatabase = VB6Helpers.DBEngine.CreateDatabase(file, ";LANGID=0x0409")
        Dim td As DAOTableDef = db.CreateTableDef("Items")
        ' Only Name is filled when rows are added; Qty stays empty.
        td.Fields.Append(td.CreateField("Name", DAOEnums.DataTypeEnum.dbText, 20))
        td.Fields.Append(td.CreateField("Qty", DAOEnums.DataTypeEnum.dbLong))
        db.TableDefs.Append(td)
        Dim rs As DAORecordset = db.OpenRecordset("Items", DAOEnums.RecordsetTypeEnum.dbOpenDynaset)
        For Each n In {"A", "B", "C"}
            rs.AddNew()
            rs.Fields("Name").Value = n
            rs.Update()
        Next
        ' The data control opens the file itself from DatabaseName and RecordSource when
        ' refreshed, independently of db.
        Dim data1 As New VB6Data With {.DatabaseName = file, .RecordSource = "Items"}
        Dim text1 As New VB6TextBox With {.DataField = "Name", .Location = New Point(0, 50)}
        Dim text2 As New VB6TextBox With {.DataField = "Qty", .Location = New Point(0, 80)}
        OnForm(
            Sub(form)
                text1.DataSource = data1
                text2.DataSource = data1
                ' Refresh comes after both text boxes are bound and loads the first row, "A".
                data1.Refresh()
                Assert.Equal("A", text1.Text)
                text1.Text = "A2"
                ' The click writes the edited "A2" back before moving to "B".
                ClickNext(data1)
                Assert.True(WaitFor(Function() text1.Text = "B"))
                ' An empty result disables the buttons; an assigned recordset enables them again.
                data1.RecordSource = "SELECT * FROM Items WHERE Name = 'none'"
                data1.Refresh()
                ' Assigning a recordset replaces the one opened from RecordSource. Its first row
                ' shows "A2", so the earlier edit reached the table.
                data1.Recordset = db.OpenRecordset("Items", DAOEnums.RecordsetTypeEnum.dbOpenDynaset)
                Assert.Equal("A2", text1.Text)
                ClickNext(data1)
                Assert.True(WaitFor(Function() text1.Text = "B"))
                ' Requery reloads and returns to the first row, so text1 shows "A2" again.
                data1.Recordset_Requery()
                Assert.Equal("A2", text1.Text)
                ' A value the field refuses is reported through the Error event.
                Dim refused As Short
                ' The handler records the error number and sets response to 0; the test only needs
                ' refused to become nonzero.
                AddHandler data1.Error, Sub(ByRef dataErr As Short, ByRef response As Short)
                                            refused = dataErr
                                            response = 0
                                        End Sub
                ' "many" cannot go into the numeric Qty field, so the write-back on the next click
                ' fails.
                text2.Text = "many"
                ClickNext(data1)
                Assert.True(WaitFor(Function() refused <> 0))
            End Sub, data1, text1, text2)
    End Sub

    ' A ported class with DataSourceBehavior vbDataSource: one ADO recordset per data member.
    Private Class TwoMembers
        Implements IVB6DataSourceClass
        ''' <summary>
        ''' One recordset per member name, created on first request and kept, so every later request
        ''' for that name gets the same object at its current position.
        ''' </summary>
        Private ReadOnly _sets As New Dictionary(Of String, ADODB.Recordset)

        Public Sub GetDataMember(ByRef dataMember As String, ByRef data As Object) Implements IVB6DataSourceClass.GetDataMember
            If Not _sets.ContainsKey(dataMember) Then
                _sets(dataMember) = NewRecordset()
                ' "Second" starts one row ahead, on "Ink", so the two members show different text
                ' from identical data.
                If dataMember = "Second" Then _sets(dataMember).MoveNext()
            End If
            data = _sets(dataMember)
        End Sub

        ''' <summary>
        ''' Member-change notices are ignored; the cached recordsets stay as they are.
        ''' </summary>
        Public Sub DataMemberChanged(dataMember As String) Implements IVB6DataSourceClass.DataMemberChanged
        End Sub

        Public ReadOnly Property DataMembers As VB6DataMembers Implements IVB6DataSourceClass.DataMembers
            Get
                ' A new VB6DataMembers is returned on every read, and nothing is added to it here.
                Return New VB6DataMembers
            End Get
        End Property
    End Class

    <Fact>
    Public Sub BoundControlsUseAndSwitchDataMembersOfOneSourceClass()
        Dim source As New TwoMembers
        Dim text1 As New VB6TextBox With {.DataField = "Name", .DataMember = "First"}
        Dim text2 As New VB6TextBox With {.DataField = "Name", .DataMember = "Second"}
        OnForm(
            Sub(form)
                text1.DataSource = source
                text2.DataSource = source
                Assert.Equal("Pen", text1.Text)
                Assert.Equal("Ink", text2.Text)
                ' Changing DataMember alone switches text1 to the other cached recordset.
                text1.DataMember = "Second"
                Assert.Equal("Ink", text1.Text)
                text1.DataMember = "First"
                Assert.Equal("Pen", text1.Text)
                Dim first As Object = Nothing
                ' This hands back the very recordset text1 is bound to, so moving it moves text1
                ' too.
                source.GetDataMember("First", first)
                DirectCast(first, ADODB.Recordset).MoveNext()
                Assert.Equal("Ink", text1.Text)
            End Sub, text1, text2)
    End Sub

    ' The server, port and credentials of the test database come from .ci/run; localhost by default.
    Private Shared Function PgSetting(ByVal name As String, ByVal value As String) As String
        ' If returns the variable's value whenever it is set, even to an empty string, and the
        ' default only when it is unset.
        Return If(Environment.GetEnvironmentVariable("VBLIB_PG_" & name), value)
    End Function

    ' A form's RemoteData control over PostgreSQL through ODBC: rows shown, a typed edit written on
    ' the move, and a bad statement reported through the Error event.
    <Fact>
    Public Sub RemoteDataControlBrowsesAndWritesBackPostgresTableOverOdbc()
        ' The doubled braces are String.Format's escape for the literal braces around the driver
        ' name; slots 0 to 4 take the five settings in order.
        Dim connect As String = String.Format("DRIVER={{PostgreSQL Unicode}};SERVER={0};PORT={1};DATABASE={2};UID={3};PWD={4}",
            PgSetting("SERVER", "localhost"), PgSetting("PORT", "5432"), PgSetting("DATABASE", "vblibtest"), PgSetting("USER", "vblibtest"), PgSetting("PASSWORD", "vblibtest"))
        Dim rd As New VB6RemoteData With {.Connect = connect, .SQL = "SELECT id, name, price FROM items ORDER BY id", .BatchSize = 5, .UpdateCriteria = 2, .UpdateOperation = 1}
        Dim name As New VB6TextBox With {.DataField = "name"}, price As New VB6TextBox With {.DataField = "price"}
        Dim errors As New List(Of String)
        AddHandler rd.Error,
            Sub(number As Integer, ByRef description As String, scode As Integer, source As String, helpFile As String, helpContext As Integer, ByRef cancelDisplay As Boolean)
                ' Errors are collected instead of shown; cancelDisplay True keeps a message box
                ' from blocking the test.
                errors.Add(description)
                cancelDisplay = True
            End Sub
        OnForm(
            Sub(form)
                name.DataSource = rd
                price.DataSource = rd
                rd.Refresh()
                Assert.Equal({"Pen", "1.50"}, {name.Text, price.Text})
                ' Batch and update settings made before the open are applied to the resultset.
                Assert.Equal({5, 2, 1}, {rd.Resultset.BatchSize, rd.Resultset.UpdateCriteria, rd.Resultset.UpdateOperation})
                ' Refreshing again closes the replaced connection: the server keeps as many sessions.
                Dim sessions As Func(Of Integer) =
                    Function()
                        ' Each count opens its own connection, so the probe is always included and
                        ' two readings compare like with like.
                        Using db As New Odbc.OdbcConnection(connect), cmd As New Odbc.OdbcCommand("SELECT count(*) FROM pg_stat_activity WHERE usename = current_user", db)
                            db.Open()
                            Return CInt(cmd.ExecuteScalar())
                        End Using
                    End Function
                Dim open As Integer = sessions()
                rd.Refresh()
                ' The old connection's close may reach the server a little later, so the count is
                ' polled; a failure message carries the last count.
                Assert.True(WaitFor(Function() sessions() = open), sessions().ToString())
                rd.Resultset_MoveNext()
                Assert.Equal({"Ink", "2.25"}, {name.Text, price.Text})
                ' Focus and SelectAll make the typed text replace all of "Ink"; xdotool sends real
                ' key presses to the focused window.
                name.Focus()
                name.SelectAll()
                Using typing As Process = Process.Start("xdotool", "type Quill")
                    Assert.True(WaitFor(Function() name.Text = "Quill"), name.Text)
                End Using
                ' Moving back writes "Quill" into row 2 before showing "Pen".
                rd.Resultset_MovePrevious()
                Assert.Equal("Pen", name.Text)
                Dim stored As Object
                ' A separate connection reads what the server stored, not what the resultset
                ' holds.
                Using db As New Odbc.OdbcConnection(connect), cmd As New Odbc.OdbcCommand("SELECT name FROM items WHERE id = ?", db)
                    db.Open()
                    cmd.Parameters.AddWithValue("id", 2)
                    stored = cmd.ExecuteScalar()
                    cmd.CommandText = "UPDATE items SET name = ? WHERE id = ?"
                    ' ODBC binds "?" markers by position, so the name parameter goes in front of
                    ' the existing id parameter to match the UPDATE; this restores "Ink" for later
                    ' runs.
                    cmd.Parameters.Insert(0, New Odbc.OdbcParameter("name", "Ink"))
                    cmd.ExecuteNonQuery()
                End Using
                Assert.Equal("Quill", stored)
                rd.SQL = "SELECT nosuchcolumn FROM items"
                rd.Refresh()
                ' The bad statement gives exactly one error, whose description names the missing
                ' column.
                Assert.Contains("nosuchcolumn", Assert.Single(errors))
                ' A change of SQL while nothing is open closes without running the old statement.
                rd.SQL = ""
                Assert.Single(errors)
            End Sub, rd, name, price)
    End Sub

    <Fact>
    Public Sub WinsockClientAndServerExchangeDataOverTcp()
        RunInMessageLoop(
            Sub()
                Using form As New VB6Form, listener As New VB6Winsock, server As New VB6Winsock, client As New VB6Winsock
                    form.Show()
                    Sited(form, listener, server, client)
                    Dim received As String = "", reply As String = "", connected As Boolean
                    ' The listener only takes requests; each accepted connection goes to the
                    ' separate server control.
                    AddHandler listener.ConnectionRequest, Sub(id) server.Accept(id)
                    AddHandler server.DataArrival,
                        Sub(bytes)
                            Dim s As Object = ""
                            server.GetData(s)
                            ' Text is appended because one send may arrive in several DataArrival
                            ' events.
                            received &= CStr(s)
                            ' Each piece is echoed with a "re:" prefix, so "hello" returns as
                            ' "re:hello".
                            server.SendData("re:" & CStr(s))
                        End Sub
                    AddHandler client.ConnectEvent6, Sub() connected = True
                    AddHandler client.DataArrival,
                        Sub(bytes)
                            Dim s As String
                            client.GetData(s)
                            reply &= CStr(s)
                        End Sub
                    ' Port 0 asks for a free port; after Listen, LocalPort reads back the real one
                    ' for the client.
                    listener.LocalPort = 0
                    listener.Listen()
                    Assert.Equal(2S, listener.State)
                    client.Connect("127.0.0.1", listener.LocalPort)
                    ' Connect is asynchronous, so the state is checked only after ConnectEvent6
                    ' has fired.
                    Assert.True(WaitFor(Function() connected))
                    Assert.Equal(7S, client.State)
                    client.SendData("hello")
                    Assert.True(WaitFor(Function() reply = "re:hello"), reply)
                    Assert.Equal("hello", received)
                    Assert.Equal("127.0.0.1", server.RemoteHostIP)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub WinsockRaisesErrorOnRefusedConnectAndSendsUdpDatagrams()
        RunInMessageLoop(
            Sub()
                Using form As New VB6Form, client As New VB6Winsock, a As New VB6Winsock, b As New VB6Winsock
                    form.Show()
                    Sited(form, client, a, b)
                    Dim number As Integer
                    AddHandler client.Error, Sub(n, ByRef d, sc, src, hf, hc, ByRef cancel) number = n
                    ' Nothing listens on the FreePort port, so the connection is refused; the
                    ' error arrives as an event, hence the wait.
                    client.Connect("127.0.0.1", FreePort())
                    Assert.True(WaitFor(Function() number <> 0))
                    Assert.Equal(10061, number)
                    ' After the failure the control is left in state 9.
                    Assert.Equal(9S, client.State)

                    Dim got As String = ""
                    AddHandler b.DataArrival,
                        Sub(bytes)
                            Dim s As Object = ""
                            b.GetData(s)
                            ' Each arrival records the text and the event's byte count, e.g.
                            ' "datagram:8 " for the eight-byte string.
                            got &= CStr(s) & ":" & bytes & " "
                        End Sub
                    a.Protocol = MSWinsockLib.ProtocolConstants.sckUDPProtocol
                    b.Protocol = MSWinsockLib.ProtocolConstants.sckUDPProtocol
                    ' Binding to port 0 picks a free port that a then targets through LocalPort;
                    ' UDP needs no connect step.
                    b.Bind(0)
                    a.RemoteHost = "127.0.0.1"
                    a.RemotePort = b.LocalPort
                    a.SendData("datagram")
                    Assert.True(WaitFor(Function() got <> ""))
                    Assert.Equal("datagram:8 ", got)
                    ' Two datagrams sent back to back: one DataArrival each, with its own size and data.
                    got = ""
                    a.SendData("x1")
                    a.SendData("y22")
                    ' "x1:2 " has 5 characters and "y22:3 " 6, so a length of 10 is reached only
                    ' after both arrivals.
                    Assert.True(WaitFor(Function() got.Length >= 10))
                    Assert.Equal("x1:2 y22:3 ", got)
                End Using
            End Sub)
    End Sub

    ' A one-shot HTTP server on 127.0.0.1 answering count requests, then stopping.
    Private Shared Function ServeHttp(count As Integer, ByRef port As Integer) As Thread
        ' The listener starts before the thread, so the port is known on return and early
        ' connections queue until accepted.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        port = CType(l.LocalEndpoint, IPEndPoint).Port
        Dim t As New Thread(
            Sub()
                Try
                    For i As Integer = 1 To count
                        ' Exactly count connections are served one after another; if fewer clients
                        ' come, the thread waits in AcceptTcpClient.
                        Using c As TcpClient = l.AcceptTcpClient()
                            c.ReceiveTimeout = 5000
                            Dim st As NetworkStream = c.GetStream(), buf(4095) As Byte, req As String = ""
                            ' Reading stops at the blank line ending the headers, or when the peer
                            ' closes (Read returns 0); request bodies are not read.
                            Do Until req.Contains(vbCrLf & vbCrLf)
                                Dim n As Integer = st.Read(buf, 0, buf.Length)
                                If n = 0 Then Exit Do
                                req &= Encoding.ASCII.GetString(buf, 0, n)
                            Loop
                            ' The path is the second space-separated token of the request line,
                            ' e.g. "/hello" from "GET /hello HTTP/1.0".
                            Dim path As String = req.Split(" "c)(1)
                            Dim status As String = If(path = "/missing", "404 Not Found", "200 OK")
                            Dim body As String = "body of " & path
                            ' The body is ASCII, so its character count equals its byte count and
                            ' serves as Content-Length.
                            Dim answer() As Byte = Encoding.ASCII.GetBytes("HTTP/1.0 " & status & vbCrLf & "Content-Type: text/plain" & vbCrLf &
                                "X-Test: yes" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & body)
                            st.Write(answer, 0, answer.Length)
                        End Using
                    Next
                Catch
                Finally
                    ' Any exception, including a read past the 5-second receive timeout, ends
                    ' serving silently, and the listener is stopped either way.
                    l.Stop()
                End Try
            End Sub)
        ' A background thread cannot keep the test process alive if it stays blocked.
        t.IsBackground = True
        t.Start()
        Return t
    End Function

    <Fact>
    Public Sub InetOpenUrlAndExecuteFetchFromLocalServer()
        Dim port As Integer
        ' Two requests are served, matching the OpenURL and Execute calls below.
        Dim server As Thread = ServeHttp(2, port)
        RunInMessageLoop(
            Sub()
                Using form As New VB6Form, inet As New VB6Inet
                    form.Show()
                    Sited(form, inet)
                    Dim url As String = "http://127.0.0.1:" & port
                    ' OpenURL returns the body directly, after which the response code and headers
                    ' of that response are readable.
                    Assert.Equal("body of /hello", inet.OpenURL(url & "/hello"))
                    Assert.Equal(200, inet.ResponseCode)
                    Assert.Equal("yes", inet.GetHeader("X-Test"))
                    Dim state As Short
                    ' The handler is added after OpenURL, so only state changes from Execute are
                    ' recorded.
                    AddHandler inet.StateChanged, Sub(s) state = s
                    inet.Execute(url & "/missing", "GET")
                    Assert.True(WaitFor(Function() state <> 0))
                    Assert.Equal(12S, state)
                    Assert.Equal(404, inet.ResponseCode)
                    ' GetChunk reads the body that the server also sends with the 404.
                    Assert.Equal("body of /missing", inet.GetChunk(1024))
                End Using
            End Sub)
        ' Join succeeds only once the server thread has answered both requests and returned.
        Assert.True(server.Join(5000))
    End Sub

    <Fact>
    Public Sub CommMapiAndDdeKeepStateAndRaiseErrors()
        Using comm As New VB6MSComm
            comm.CommPort = 3
            comm.Settings = "19200,e,7,2"
            comm.RThreshold = 1
            comm.PortOpen = True
            ' Each property set before opening reads back unchanged after PortOpen becomes True.
            Assert.Equal("3 19200,e,7,2 1 True", comm.CommPort & " " & comm.Settings & " " & comm.RThreshold & " " & comm.PortOpen)
        End Using
        Using session As New VB6MAPISession, messages As New VB6MAPIMessages
            session.UserName = "tester"
            session.SignOn()
            ' SignOn gives a nonzero SessionID, which messages takes over; SignOff returns it to
            ' 0.
            Assert.NotEqual(0, session.SessionID)
            messages.SessionID = session.SessionID
            messages.MsgSubject = "Subject"
            Assert.Equal(session.SessionID, messages.SessionID)
            Assert.Equal("Subject", messages.MsgSubject)
            session.SignOff()
            Assert.Equal(0, session.SessionID)
        End Using
        Using form As New VB6Form
            Dim text1 As New VB6TextBox
            form.Controls.Add(text1)
            ' Setting a LinkTopic without a server is expected to raise 380, and LinkExecute on a
            ' text box with no open link 293.
            Assert.Equal(380, ErrNumber(Sub() text1.LinkTopic = "NoPipe"))
            Assert.Equal(293, ErrNumber(Sub() text1.LinkExecute("[cmd]")))
        End Using
    End Sub

End Class
