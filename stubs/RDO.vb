' Stands in for Remote Data Objects (RDO): the engine, environment, connection, query and
' resultset that VB6RemoteData drives. RDO is the ODBC layer of classic VB; here the work goes to
' System.Data.Odbc (unixODBC and a server's ODBC driver, e.g. odbc-postgresql): a connection is an
' OdbcConnection, and a resultset is a table that an OdbcDataAdapter fills from the query's SQL and
' that an OdbcCommandBuilder's statements write back.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Odbc
Imports System.Linq

Namespace RDO

    Public Enum CursorDriverConstants
        rdUseIfNeeded = 0
        rdUseOdbc = 1
        rdUseServer = 2
        rdUseClientBatch = 3
        rdUseNone = 4
    End Enum

    Public Enum LockTypeConstants
        rdConcurReadOnly = 1
        rdConcurLock = 2
        rdConcurRowVer = 3
        rdConcurValues = 4
        rdConcurBatch = 5
    End Enum

    Public Enum EditModeConstants
        rdEditNone = 0
        rdEditInProgress = 1
        rdEditAdd = 2
    End Enum

    Public Class rdoEngine
        Public Property rdoDefaultCursorDriver As CursorDriverConstants
        Public Property rdoDefaultErrorThreshold As Integer
        Public Property rdoDefaultLoginTimeout As Integer
        Public ReadOnly Property rdoVersion As String = "2.0"
        Public ReadOnly Property rdoEnvironments As New List(Of rdoEnvironment) From {New rdoEnvironment}
    End Class

    ''' <summary>BeginTrans starts a transaction on each open connection; CommitTrans and RollbackTrans end them.</summary>
    Public Class rdoEnvironment
        Public Property CursorDriver As CursorDriverConstants
        Public Property LoginTimeout As Integer
        Public Property UserName As String = ""
        Public Property Password As String = ""
        Public ReadOnly Property rdoConnections As New List(Of rdoConnection)

        ''' <summary>
        ''' Opens the ODBC connect string ("DSN=...;UID=...;PWD=..." or "DRIVER={...};SERVER=...;..."),
        ''' taking the DSN, user name and password from dsName and the environment where it has none.
        ''' </summary>
        Public Function OpenConnection(dsName As String, Optional prompt As Object = Nothing, Optional [readOnly] As Object = Nothing, Optional connect As Object = Nothing, Optional options As Object = Nothing) As rdoConnection
            ' The prompt, readOnly and options arguments are ignored in this stub. In RDO, prompt
            ' sets whether the ODBC driver manager asks the user for missing connection details,
            ' and readOnly opens the connection for reading only.
            Dim b As New OdbcConnectionStringBuilder(If(TryCast(connect, String), ""))
            If dsName <> "" AndAlso Not b.ContainsKey("DSN") Then b.Dsn = dsName
            If UserName <> "" AndAlso Not b.ContainsKey("UID") Then b("UID") = UserName
            If Password <> "" AndAlso Not b.ContainsKey("PWD") Then b("PWD") = Password
            Dim c As New rdoConnection(New OdbcConnection(b.ConnectionString))
            If LoginTimeout > 0 Then c.Odbc.ConnectionTimeout = LoginTimeout
            c.Odbc.Open()
            rdoConnections.Add(c)
            Return c
        End Function

        Public Sub BeginTrans()
            For Each c In rdoConnections
                c.Transaction = c.Odbc.BeginTransaction()
            Next
        End Sub

        Public Sub CommitTrans()
            For Each c In rdoConnections
                c.Transaction.Commit()
                c.Transaction = Nothing
            Next
        End Sub

        Public Sub RollbackTrans()
            For Each c In rdoConnections
                c.Transaction.Rollback()
                c.Transaction = Nothing
            Next
        End Sub

        Public Sub Close()
            For Each c In rdoConnections
                c.Close()
            Next
            rdoConnections.Clear()
        End Sub
    End Class

    Public Class rdoConnection
        Friend ReadOnly Odbc As OdbcConnection
        ''' <summary>The environment's open transaction, which the resultsets' statements run in.</summary>
        Friend Transaction As OdbcTransaction
        ''' <summary>
        ''' Starts at 0 in this stub, and OpenResultset passes it to OdbcCommand.CommandTimeout,
        ''' where 0 means no time limit. RDO's QueryTimeout defaults to 30 seconds.
        ''' </summary>
        Public Property QueryTimeout As Integer
        Public Property LogMessages As String = ""

        Friend Sub New(odbc As OdbcConnection)
            Me.Odbc = odbc
        End Sub

        Public Function CreateQuery(name As String, sqlString As String) As rdoQuery
            Return New rdoQuery With {.Name = name, .SQL = sqlString, .Connection = Me}
        End Function

        Public Sub Close()
            Odbc.Close()
        End Sub
    End Class

    Public Class rdoQuery
        Friend Connection As rdoConnection
        Public Property Name As String
        Public Property SQL As String
        Public Property KeysetSize As Integer
        Public Property LockType As LockTypeConstants = LockTypeConstants.rdConcurReadOnly
        Public Property MaxRows As Integer
        Public Property RowsetSize As Integer

        ''' <summary>Runs the SQL on the connection; a MaxRows above zero caps the rows fetched.</summary>
        Public Function OpenResultset(Optional type As Object = Nothing, Optional lockType As Object = Nothing, Optional options As Object = Nothing) As rdoResultset
            ' The type and options arguments are ignored, so every resultset is the whole fetched
            ' table held on the client. In RDO, type chooses a forward-only, static, keyset or
            ' dynamic cursor.
            Dim command As New OdbcCommand(SQL, Connection.Odbc) With {.CommandTimeout = Connection.QueryTimeout}
            Return New rdoResultset(New OdbcDataAdapter(command), Connection, MaxRows) With {.LockType = CType(If(lockType, Me.LockType), LockTypeConstants)}
        End Function
    End Class

    ''' <summary>
    ''' Moves over the fetched rows. AddNew and Edit fill a buffer row that Update stores and, unless
    ''' the lock type is rdConcurBatch, writes to the server; BatchUpdate writes the stored changes and
    ''' CancelBatch drops them. A bookmark is the row's position.
    ''' </summary>
    Public Class rdoResultset
        Private ReadOnly _table As New DataTable
        Private ReadOnly _adapter As OdbcDataAdapter
        Private ReadOnly _connection As rdoConnection
        Private ReadOnly _maxRows As Integer
        Private _pos As Integer
        Private _buffer As DataRow
        Public ReadOnly Property rdoColumns As rdoColumns
        Public Property LockType As LockTypeConstants = LockTypeConstants.rdConcurReadOnly
        Public Property EditMode As EditModeConstants
        Public Property BatchSize As Integer
        Public Property BatchCollisionCount As Integer
        Public Property BatchCollisionRows As Object
        Public Property UpdateCriteria As Short
        Public Property UpdateOperation As Short

        ''' <summary>The command builder makes the adapter's INSERT, UPDATE and DELETE from its SELECT.</summary>
        Friend Sub New(adapter As OdbcDataAdapter, connection As rdoConnection, maxRows As Integer)
            _adapter = adapter
            _connection = connection
            _maxRows = maxRows
            Dim builder As New OdbcCommandBuilder(adapter)
            ' Its statements run in the connection's open transaction, as the SELECT does.
            AddHandler adapter.RowUpdating, Sub(sender, e) If e.Command IsNot Nothing Then e.Command.Transaction = connection.Transaction
            Fill()
            rdoColumns = New rdoColumns(Me, _table)
        End Sub

        Private Sub Fill()
            _adapter.SelectCommand.Transaction = _connection.Transaction
            _table.Clear()
            _adapter.Fill(0, _maxRows, _table)
        End Sub

        ''' <summary>Writes the table's changes; the written rows are then taken as fetched.</summary>
        Private Sub Save()
            _adapter.SelectCommand.Transaction = _connection.Transaction
            _adapter.Update(_table)
        End Sub

        Friend ReadOnly Property Row As DataRow
            Get
                If _buffer IsNot Nothing Then Return _buffer
                If BOF OrElse EOF Then Throw New InvalidOperationException("No current row.")
                Return _table.Rows(_pos)
            End Get
        End Property

        Public ReadOnly Property Updatable As Boolean
            Get
                Return LockType <> LockTypeConstants.rdConcurReadOnly
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return _pos < 0 OrElse _table.Rows.Count = 0
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return _pos >= _table.Rows.Count OrElse _table.Rows.Count = 0
            End Get
        End Property

        Public Property AbsolutePosition As Integer
            Get
                Return If(BOF OrElse EOF, -1, _pos + 1)
            End Get
            Set(value As Integer)
                Go(value - 1)
            End Set
        End Property

        Public Property PercentPosition As Single
            Get
                Return If(_table.Rows.Count = 0, 0, CSng(Math.Max(_pos, 0) * 100 / _table.Rows.Count))
            End Get
            Set(value As Single)
                Go(CInt(Math.Floor(value * _table.Rows.Count / 100)))
            End Set
        End Property

        Public Property Bookmark As Object
            Get
                Return _pos
            End Get
            Set(value As Object)
                Go(CInt(value))
            End Set
        End Property

        ''' <summary>Moving drops a pending AddNew or Edit.</summary>
        Private Sub Go(p As Integer)
            CancelUpdate()
            _pos = Math.Max(-1, Math.Min(p, _table.Rows.Count))
        End Sub

        Public Sub MoveFirst()
            Go(0)
        End Sub

        Public Sub MoveLast()
            Go(_table.Rows.Count - 1)
        End Sub

        Public Sub MoveNext()
            Go(_pos + 1)
        End Sub

        Public Sub MovePrevious()
            Go(_pos - 1)
        End Sub

        Public Sub Move(rows As Integer, Optional startBookmark As Object = Nothing)
            Go(If(startBookmark Is Nothing OrElse TypeOf startBookmark Is Reflection.Missing, _pos, CInt(startBookmark)) + rows)
        End Sub

        Public Sub AddNew()
            CancelUpdate()
            _buffer = _table.NewRow
            EditMode = EditModeConstants.rdEditAdd
        End Sub

        ''' <summary>
        ''' Neither this method nor Update checks Updatable, so a rdConcurReadOnly resultset still
        ''' takes edits and Save writes them to the server. RDO raises an error when Edit or AddNew
        ''' is called on a resultset that is not updatable.
        ''' </summary>
        Public Sub Edit()
            CancelUpdate()
            _buffer = Row
            _buffer.BeginEdit()
            EditMode = EditModeConstants.rdEditInProgress
        End Sub

        Public Sub Update()
            If EditMode = EditModeConstants.rdEditAdd Then
                _table.Rows.Add(_buffer)
            ElseIf EditMode = EditModeConstants.rdEditInProgress Then
                _buffer.EndEdit()
            End If
            _buffer = Nothing
            EditMode = EditModeConstants.rdEditNone
            If LockType <> LockTypeConstants.rdConcurBatch Then Save()
        End Sub

        Public Sub CancelUpdate()
            If EditMode = EditModeConstants.rdEditInProgress Then _buffer.CancelEdit()
            _buffer = Nothing
            EditMode = EditModeConstants.rdEditNone
        End Sub

        Public Sub BatchUpdate(Optional singleRow As Object = Nothing, Optional force As Object = Nothing)
            Update()
            Save()
        End Sub

        Public Sub CancelBatch(Optional singleRow As Object = Nothing)
            CancelUpdate()
            _table.RejectChanges()
            Go(_pos)
        End Sub

        Public Sub Requery(Optional options As Object = Nothing)
            CancelUpdate()
            Fill()
            Go(0)
        End Sub

        Public Sub Resync()
            CancelUpdate()
        End Sub

        ''' <summary>One result set only.</summary>
        Public Function MoreResults() As Boolean
            ' Fixed at False in this stub, so any further result sets of a multi-statement query
            ' are never reached. In RDO, MoreResults moves to the next pending result set and
            ' returns True when there is one.
            Return False
        End Function

        ''' <summary>
        ''' Empty in this stub. In RDO, Cancel stops a query that is still running asynchronously.
        ''' </summary>
        Public Sub Cancel()
        End Sub

        ''' <summary>
        ''' This only drops a pending edit, so the rows, position and columns can still be read
        ''' afterwards. RDO raises an error when a closed resultset is used.
        ''' </summary>
        Public Sub Close()
            CancelUpdate()
        End Sub
    End Class

    Public Class rdoColumns
        Private ReadOnly _list As List(Of rdoColumn)

        Friend Sub New(rs As rdoResultset, table As DataTable)
            _list = table.Columns.Cast(Of DataColumn).Select(Function(c) New rdoColumn(rs, c.ColumnName)).ToList
        End Sub

        Default Public ReadOnly Property Item(index As Object) As rdoColumn
            Get
                If TypeOf index Is String Then Return _list.First(Function(c) String.Equals(c.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                Return _list(CInt(index))
            End Get
        End Property
    End Class

    Public Class rdoColumn
        Private ReadOnly _rs As rdoResultset

        Friend Sub New(rs As rdoResultset, name As String)
            _rs = rs
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String

        ''' <summary>The current row's value; DBNull when null.</summary>
        Public Property Value As Object
            Get
                Return _rs.Row(Name)
            End Get
            Set(value As Object)
                _rs.Row(Name) = If(value, DBNull.Value)
            End Set
        End Property
    End Class

End Namespace
