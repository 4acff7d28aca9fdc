' Stands in for the DAO database engine (DBEngine and its object tree) that src/DAO*.vb wraps.
' A plain in-memory engine: databases live by name for the life of the process, a table keeps its
' rows in a DataTable, recordsets move over those rows. No SQL is run beyond "SELECT * FROM table
' [WHERE ...] [ORDER BY ...]" and the DELETE, UPDATE and INSERT ... VALUES of Database.Execute,
' whose clauses go to DataTable.Select and DataColumn expressions.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports System.Text.RegularExpressions

Namespace DAO

    Friend Module Args
        ' The wrappers pass Missing.Value (or Nothing) for an omitted argument.
        Function Opt(v As Object, Optional d As Object = Nothing) As Object
            Return If(v Is Nothing OrElse TypeOf v Is Reflection.Missing, d, v)
        End Function
    End Module

    Public Class _DAO
        Public ReadOnly Property Properties As New Properties
        Public Property Name As String = ""
    End Class

    Public Class _Collection(Of T)
        Implements IEnumerable
        Friend ReadOnly List As New List(Of T)

        Public ReadOnly Property Count As Short
            Get
                Return CShort(List.Count)
            End Get
        End Property

        Default Public ReadOnly Property Item(indexOrName As Object) As T
            Get
                If Not TypeOf indexOrName Is String Then Return List(CInt(indexOrName))
                Dim o = Named(CStr(indexOrName))
                If o Is Nothing Then Throw New ArgumentException("Item not found in this collection: " & CStr(indexOrName))
                Return o
            End Get
        End Property

        Friend Function Named(name As String) As T
            Return List.Find(Function(o) String.Equals(CStr(CObj(o).Name), name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Sub Refresh()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator
        End Function
    End Class

    Public Class _DynaCollection(Of T)
        Inherits _Collection(Of T)

        Public Sub Append(obj As Object)
            ' Append takes any object of the element type and does not check for a duplicate name,
            ' where DAO refuses one; Named then finds only the first of that name.
            List.Add(DirectCast(obj, T))
        End Sub

        Public Sub Delete(name As String)
            List.Remove(Item(name))
        End Sub
    End Class

    Public Class Workspaces : Inherits _DynaCollection(Of Workspace) : End Class
    Public Class Databases : Inherits _Collection(Of Database) : End Class
    Public Class Connections : Inherits _Collection(Of Connection) : End Class
    Public Class TableDefs : Inherits _DynaCollection(Of TableDef) : End Class
    Public Class QueryDefs : Inherits _DynaCollection(Of QueryDef) : End Class
    Public Class Recordsets : Inherits _Collection(Of Recordset) : End Class
    Public Class Fields : Inherits _DynaCollection(Of Field) : End Class
    Public Class Indexes : Inherits _DynaCollection(Of Index) : End Class
    Public Class Relations : Inherits _DynaCollection(Of Relation) : End Class
    Public Class Parameters : Inherits _Collection(Of Parameter) : End Class
    Public Class Properties : Inherits _DynaCollection(Of [Property]) : End Class
    Public Class Errors : Inherits _Collection(Of [Error]) : End Class

    Public Class [Error]
        Public Property Description As String = ""
        Public Property HelpContext As Integer
        Public Property HelpFile As String = ""
        Public Property Number As Integer
        Public Property Source As String = ""
    End Class

    Public Class [Property]
        Inherits _DAO
        Public Property Inherited As Boolean
        Public Property Type As Short
        Public Property Value As Object
    End Class

    Public Class Parameter
        Inherits _DAO
        Public Property Direction As Short = 1
        Public Property Type As Short
        Public Property Value As Object
    End Class

    <Runtime.InteropServices.ProgId("DAO.DBEngine.36")>
    Public Class DBEngine : Inherits _DBEngine : End Class

    ''' <summary>Engine-wide calls go to the default workspace, Workspaces(0).</summary>
    Public Class _DBEngine
        Inherits _DAO
        Public ReadOnly Property Workspaces As New Workspaces
        ''' <summary>
        ''' Nothing is ever added here, since failures in this engine come out as .NET exceptions;
        ''' DAO fills Errors after a failed call.
        ''' </summary>
        Public ReadOnly Property Errors As New Errors
        Public Property DefaultPassword As String = ""
        Public Property DefaultUser As String = "admin"
        Public Property DefaultType As Integer = 2
        Public Property IniPath As String = ""
        Public Property LoginTimeout As Short
        Public Property SystemDB As String = ""
        Public ReadOnly Property Version As String = "3.6"

        Public Sub New()
            Workspaces.Append(New Workspace With {.Name = "#Default Workspace#", .UserName = DefaultUser, .Type = DefaultType})
        End Sub

        Public Sub BeginTrans()
            Workspaces(0).BeginTrans()
        End Sub

        Public Sub CommitTrans(Optional [option] As Integer = 0)
            Workspaces(0).CommitTrans([option])
        End Sub

        Public Sub Rollback()
            Workspaces(0).Rollback()
        End Sub

        Public Function CreateDatabase(name As String, locale As String, Optional [option] As Object = Nothing) As Database
            Return Workspaces(0).CreateDatabase(name, locale, [option])
        End Function

        ''' <summary>Not appended to Workspaces; the caller appends it.</summary>
        Public Function CreateWorkspace(name As String, userName As String, password As String, Optional useType As Object = Nothing) As Workspace
            ' The password is ignored, while DAO checks the user name and password against its
            ' workgroup information.
            Return New Workspace With {.Name = name, .UserName = userName, .Type = CInt(Opt(useType, DefaultType))}
        End Function

        ''' <summary>The stand-in has no files: the compacted database is the same store under the new name.</summary>
        Public Sub CompactDatabase(srcName As String, dstName As String, Optional dstLocale As Object = Nothing, Optional options As Object = Nothing, Optional srcLocale As Object = Nothing)
            Database.Files(dstName) = Database.Files(srcName)
        End Sub

        Public Function OpenConnection(name As String, Optional options As Object = Nothing, Optional [readOnly] As Object = Nothing, Optional connect As Object = Nothing) As Connection
            Return Workspaces(0).OpenConnection(name, options, [readOnly], connect)
        End Function

        Public Function OpenDatabase(name As String, Optional options As Object = Nothing, Optional [readOnly] As Object = Nothing, Optional connect As Object = Nothing) As Database
            Return Workspaces(0).OpenDatabase(name, options, [readOnly], connect)
        End Function

        Public Sub SetDefaultWorkspace(name As String, password As String)
            DefaultUser = name
            DefaultPassword = password
        End Sub

        ' Locks, caches, disk statistics, ODBC registration, repair and tuning options have no
        ' counterpart in memory.
        Public Sub FreeLocks()
        End Sub

        Public Sub Idle(Optional action As Object = Nothing)
        End Sub

        Public Function ISAMStats(statNum As Integer, Optional reset As Object = Nothing) As Integer
            Return 0
        End Function

        Public Sub RegisterDatabase(dsn As String, driver As String, silent As Boolean, attributes As String)
        End Sub

        Public Sub RepairDatabase(name As String)
        End Sub

        Public Sub SetDataAccessOption([option] As Short, value As Object)
        End Sub

        Public Sub SetOption([option] As Integer, value As Object)
        End Sub
    End Class

    Public Class Workspace
        Inherits _DAO
        Public ReadOnly Property Databases As New Databases
        Public ReadOnly Property Connections As New Connections
        Public Property UserName As String = ""
        Public Property Type As Integer
        Public Property DefaultCursorDriver As Integer
        Public Property IsolateODBCTrans As Short
        Public Property LoginTimeout As Integer

        ' Each BeginTrans keeps the rows of the workspace's tables with their values; Rollback puts
        ' back the latest kept (the same row objects where they still exist, so recordsets see them).
        Private ReadOnly _saved As New Stack(Of Dictionary(Of DataTable, Dictionary(Of DataRow, Object())))

        Public Sub BeginTrans()
            Dim tables = Databases.List.Concat(Connections.List.Select(Function(c) c.Database)).SelectMany(Function(db) db.TableDefs.List).Select(Function(td) td.Data).Distinct
            _saved.Push(tables.ToDictionary(Function(t) t, Function(t) t.Rows.Cast(Of DataRow).ToDictionary(Function(r) r, Function(r) r.ItemArray)))
        End Sub

        Public Sub CommitTrans(Optional options As Integer = 0)
            _saved.Pop()
        End Sub

        Public Sub Rollback()
            For Each t In _saved.Pop()
                For Each r In t.Key.Rows.Cast(Of DataRow).ToArray
                    If Not t.Value.ContainsKey(r) Then t.Key.Rows.Remove(r)
                Next
                For Each r In t.Value
                    If r.Key.RowState = DataRowState.Detached Then t.Key.Rows.Add(r.Value) Else r.Key.ItemArray = r.Value
                Next
            Next
        End Sub

        Public Sub Close()
            For Each c In Connections.List.ToArray
                c.Close()
            Next
            For Each db In Databases.List.ToArray
                db.Close()
            Next
        End Sub

        Public Function CreateDatabase(name As String, connect As String, Optional [option] As Object = Nothing) As Database
            ' A name already in use is not refused: the new empty store replaces the old one in
            ' Files, whereas DAO fails when the database already exists.
            Return Add(New Database(name, True))
        End Function

        Public Function OpenDatabase(name As String, Optional options As Object = Nothing, Optional [readOnly] As Object = Nothing, Optional connect As Object = Nothing) As Database
            ' An unknown name does not fail as it does in DAO: the Database constructor makes a
            ' new empty store under that name instead.
            Return Add(New Database(name, False) With {.Connect = CStr(Opt(connect, "")), .Updatable = Not CBool(Opt([readOnly], False))})
        End Function

        Public Function OpenConnection(name As String, Optional options As Object = Nothing, Optional [readOnly] As Object = Nothing, Optional connect As Object = Nothing) As Connection
            Dim c As New Connection(OpenDatabase(name, options, [readOnly], connect)) With {.Owner = Me}
            Databases.List.Remove(c.Database)
            Connections.List.Add(c)
            Return c
        End Function

        Private Function Add(db As Database) As Database
            db.Owner = Me
            Databases.List.Add(db)
            Return db
        End Function
    End Class

    ''' <summary>Databases opened under one name share their tables, queries and relations.</summary>
    Public Class Database
        Inherits _DAO
        Friend Shared ReadOnly Files As New Dictionary(Of String, Database)(StringComparer.OrdinalIgnoreCase)
        Friend Owner As Workspace
        Friend _connection As Connection
        Public ReadOnly Property TableDefs As TableDefs
        Public ReadOnly Property QueryDefs As QueryDefs
        Public ReadOnly Property Relations As Relations
        Public ReadOnly Property Recordsets As New Recordsets
        Public Property Connect As String = ""
        Public Property CollatingOrder As Integer
        Public Property DesignMasterID As String = ""
        Public Property QueryTimeout As Short
        Public Property RecordsAffected As Integer
        Public Property ReplicaID As String = ""
        Public Property Transactions As Boolean = True
        Public Property Updatable As Boolean = True
        Public ReadOnly Property Version As String = "3.6"

        Friend Sub New(name As String, create As Boolean)
            Me.Name = If(name, "")
            Dim f As Database = Nothing
            If Not create AndAlso Files.TryGetValue(Me.Name, f) Then
                TableDefs = f.TableDefs : QueryDefs = f.QueryDefs : Relations = f.Relations
            Else
                TableDefs = New TableDefs : QueryDefs = New QueryDefs : Relations = New Relations
                Files(Me.Name) = Me
            End If
        End Sub

        Public ReadOnly Property Connection As Connection
            Get
                If _connection Is Nothing Then _connection = New Connection(Me)
                Return _connection
            End Get
        End Property

        Public Sub Close()
            For Each rs In Recordsets.List.ToArray
                rs.Close()
            Next
            If Owner IsNot Nothing Then Owner.Databases.List.Remove(Me)
        End Sub

        ''' <summary>A named query is saved in QueryDefs at once.</summary>
        Public Function CreateQueryDef(Optional name As Object = Nothing, Optional sqlText As Object = Nothing) As QueryDef
            Dim q As New QueryDef With {.Db = Me, .Name = CStr(Opt(name, "")), .SQL = CStr(Opt(sqlText, ""))}
            ' A duplicate name is appended as well, unlike DAO, which refuses a second query of
            ' the same name.
            If q.Name <> "" Then QueryDefs.Append(q)
            Return q
        End Function

        Public Function CreateRelation(Optional name As Object = Nothing, Optional table As Object = Nothing, Optional foreignTable As Object = Nothing, Optional attributes As Object = Nothing) As Relation
            Return New Relation With {.Name = CStr(Opt(name, "")), .Table = CStr(Opt(table, "")), .ForeignTable = CStr(Opt(foreignTable, "")), .Attributes = CInt(Opt(attributes, 0))}
        End Function

        Public Function CreateTableDef(Optional name As Object = Nothing, Optional attributes As Object = Nothing, Optional sourceTableName As Object = Nothing, Optional connect As Object = Nothing) As TableDef
            Return New TableDef With {.Name = CStr(Opt(name, "")), .Attributes = CInt(Opt(attributes, 0)), .SourceTableName = CStr(Opt(sourceTableName, "")), .Connect = CStr(Opt(connect, ""))}
        End Function

        ''' <summary>
        ''' Runs "DELETE [*] FROM table [WHERE ...]", "UPDATE table SET field = value, ... [WHERE ...]" or
        ''' "INSERT INTO table [(field, ...)] VALUES (value, ...)" and sets RecordsAffected. The WHERE
        ''' clause goes to DataTable.Select as in OpenRecordset; a value is a DataColumn expression
        ''' (a literal, the row's fields, arithmetic), worked out before any field is set.
        ''' </summary>
        Public Sub Execute(query As String, Optional options As Object = Nothing)
            Const ro = RegexOptions.IgnoreCase Or RegexOptions.Singleline
            Const tail = "(?:\s+WHERE\s+(?<where>.+?))?\s*;?\s*$"
            Dim m = Regex.Match(query, "^\s*DELETE\s+(?:\*\s+)?FROM\s+\[?(?<table>[^\]\s;]+)\]?" & tail, ro)
            If Not m.Success Then m = Regex.Match(query, "^\s*UPDATE\s+\[?(?<table>[^\]\s;]+)\]?\s+SET\s+(?<set>.+?)" & tail, ro)
            If Not m.Success Then m = Regex.Match(query, "^\s*INSERT\s+INTO\s+\[?(?<table>[^\]\s;(]+)\]?\s*(?:\((?<cols>[^)]*)\))?\s*VALUES\s*\((?<vals>.*)\)\s*;?\s*$", ro)
            Dim def = If(m.Success, TableDefs.Named(m.Groups("table").Value), Nothing)
            If def Is Nothing Then Throw New NotSupportedException("The stand-in DAO engine runs DELETE, UPDATE and INSERT ... VALUES on a table only: " & query)
            Dim t = def.Data, bare = Function(n As String) n.Trim(" "c, "["c, "]"c)
            Dim rows = t.Select(m.Groups("where").Value)
            If m.Groups("vals").Success Then
                Dim one As New DataTable, r = t.NewRow
                one.Rows.Add()
                Dim vals = Items(m.Groups("vals").Value)
                Dim cols = If(m.Groups("cols").Success, Items(m.Groups("cols").Value).Select(bare).ToArray, def.Fields.List.Select(Function(f) f.Name).ToArray)
                For i = 0 To vals.Length - 1
                    r(cols(i)) = Eval(one, vals(i), {one.Rows(0)})(0)
                Next
                t.Rows.Add(r)
                rows = {r}
            ElseIf m.Groups("set").Success Then
                Dim sets = Items(m.Groups("set").Value).Select(Function(a) a.Split({"="c}, 2)).ToArray
                Dim vals = sets.Select(Function(a) Eval(t, a(1), rows)).ToArray
                For i = 0 To sets.Length - 1
                    For j = 0 To rows.Length - 1
                        rows(j)(bare(sets(i)(0))) = vals(i)(j)
                    Next
                Next
            Else
                For Each r In rows
                    t.Rows.Remove(r)
                Next
            End If
            def.LastUpdated = Date.Now
            RecordsAffected = rows.Length
        End Sub

        ''' <summary>The items of a comma-separated list; commas inside 'text', #dates#, [names] or (...) stay.</summary>
        Private Shared Function Items(list As String) As String()
            Return Regex.Matches(list, "(?:'(?:[^']|'')*'|#[^#]*#|\[[^\]]*\]|\([^)]*\)|[^,'#\[(])+").Cast(Of Match).Select(Function(x) x.Value.Trim).ToArray
        End Function

        ''' <summary>The value of a DataColumn expression on each of the rows of t.</summary>
        Private Shared Function Eval(t As DataTable, expr As String, rows As DataRow()) As Object()
            Dim c = t.Columns.Add(Guid.NewGuid.ToString("N"), GetType(Object), expr)
            Try
                Return rows.Select(Function(r) r(c)).ToArray
            Finally
                t.Columns.Remove(c)
            End Try
        End Function

        ''' <summary>Opens a table, a saved query or the SQL text "SELECT * FROM table [WHERE ...] [ORDER BY ...]".</summary>
        Public Function OpenRecordset(name As String, Optional type As Object = Nothing, Optional options As Object = Nothing, Optional lockEdit As Object = Nothing) As Recordset
            Dim q = QueryDefs.Named(name)
            Dim src = If(q Is Nothing, name, q.Resolved())
            Dim m = Regex.Match(src, "^\s*SELECT\s+\*\s+FROM\s+\[?([^\]\s;]+)\]?(?:\s+WHERE\s+(.+?))?(?:\s+ORDER\s+BY\s+(.+?))?\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim def = TableDefs.Named(If(m.Success, m.Groups(1).Value, src))
            If def Is Nothing Then Throw New NotSupportedException("The stand-in DAO engine opens tables and SELECT * FROM a table only: " & src)
            Dim rs As New Recordset(def, Me, m.Groups(2).Value, m.Groups(3).Value) With {.Name = name, .Type = CShort(Opt(type, If(m.Success, 2, 1)))}
            Recordsets.List.Add(rs)
            Return rs
        End Function

        ''' <summary>The replica is the same store under another name, so it is always in step.</summary>
        Public Sub MakeReplica(pathName As String, description As String, Optional options As Object = Nothing)
            Files(pathName) = Files(Name)
        End Sub

        Public Sub Synchronize(dbPathName As String, Optional exchangeType As Object = Nothing)
        End Sub

        Public Sub PopulatePartial(dbPathName As String)
        End Sub

        ' The in-memory store is not protected by a password.
        Public Sub NewPassword(bstrOld As String, bstrNew As String)
        End Sub
    End Class

    ''' <summary>An ODBCDirect connection: a view of its database.</summary>
    Public Class Connection
        Friend Owner As Workspace
        Public ReadOnly Property Database As Database
        Public Property StillExecuting As Boolean

        Friend Sub New(db As Database)
            Database = db
            db._connection = Me
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Database.Name
            End Get
        End Property

        Public ReadOnly Property Connect As String
            Get
                Return Database.Connect
            End Get
        End Property

        Public ReadOnly Property QueryDefs As QueryDefs
            Get
                Return Database.QueryDefs
            End Get
        End Property

        Public ReadOnly Property Recordsets As Recordsets
            Get
                Return Database.Recordsets
            End Get
        End Property

        Public Property QueryTimeout As Short
            Get
                Return Database.QueryTimeout
            End Get
            Set(value As Short)
                Database.QueryTimeout = value
            End Set
        End Property

        Public ReadOnly Property RecordsAffected As Integer
            Get
                Return Database.RecordsAffected
            End Get
        End Property

        Public ReadOnly Property Transactions As Boolean
            Get
                Return Database.Transactions
            End Get
        End Property

        Public ReadOnly Property Updatable As Boolean
            Get
                Return Database.Updatable
            End Get
        End Property

        Public Sub Cancel()
        End Sub

        Public Sub Close()
            Database.Close()
            If Owner IsNot Nothing Then Owner.Connections.List.Remove(Me)
        End Sub

        Public Function CreateQueryDef(Optional name As Object = Nothing, Optional sqlText As Object = Nothing) As QueryDef
            Return Database.CreateQueryDef(name, sqlText)
        End Function

        Public Sub Execute(query As String, Optional options As Object = Nothing)
            Database.Execute(query, options)
        End Sub

        Public Function OpenRecordset(name As String, Optional type As Object = Nothing, Optional options As Object = Nothing, Optional lockEdit As Object = Nothing) As Recordset
            Return Database.OpenRecordset(name, type, options, lockEdit)
        End Function
    End Class

    Public Class TableDef : Inherits _TableDef : End Class

    Public Class _TableDef
        Inherits _DAO
        Public ReadOnly Property Fields As New Fields
        Public ReadOnly Property Indexes As New Indexes
        Public Property Attributes As Integer
        Public Property Connect As String = ""
        Public Property SourceTableName As String = ""
        Public Property ValidationRule As String = ""
        Public Property ValidationText As String = ""
        Public Property ReplicaFilter As Object
        Public Property ConflictTable As String = ""
        Public Property DateCreated As Object = Date.Now
        Public Property LastUpdated As Object = Date.Now
        Public Property Updatable As Boolean = True
        Private _data As DataTable

        ''' <summary>The rows, with a column for every field appended so far.</summary>
        Friend ReadOnly Property Data As DataTable
            Get
                If _data Is Nothing Then _data = New DataTable(Name)
                For Each f In Fields.List
                    If Not _data.Columns.Contains(f.Name) Then _data.Columns.Add(f.Name, f.ClrType)
                Next
                Return _data
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return Data.Rows.Count
            End Get
        End Property

        Public Function CreateField(Optional name As Object = Nothing, Optional type As Object = Nothing, Optional size As Object = Nothing) As Field
            Return Field.Create(name, type, size)
        End Function

        Public Function CreateIndex(Optional name As Object = Nothing) As Index
            Return New Index With {.Name = CStr(Opt(name, ""))}
        End Function

        Public Function OpenRecordset(Optional type As Object = Nothing, Optional options As Object = Nothing) As Recordset
            Return New Recordset(Me, Nothing, "", "") With {.Name = Name, .Type = CShort(Opt(type, 1))}
        End Function

        Public Sub RefreshLink()
        End Sub
    End Class

    Public Class Field
        Inherits _DAO
        Friend Rs As Recordset
        Private _value As Object
        Public Property Type As Short
        Public Property Size As Integer
        Public Property Attributes As Integer
        Public Property AllowZeroLength As Boolean
        Public Property Required As Boolean
        Public Property DefaultValue As Object
        Public Property OrdinalPosition As Short
        Public Property CollatingOrder As Integer
        Public Property ForeignName As String = ""
        Public Property SourceField As String = ""
        Public Property SourceTable As String = ""
        Public Property ValidateOnSet As Boolean
        Public Property ValidationRule As String = ""
        Public Property ValidationText As String = ""

        Friend Shared Function Create(name As Object, type As Object, size As Object) As Field
            Return New Field With {.Name = CStr(Opt(name, "")), .Type = CShort(Opt(type, 0S)), .Size = CInt(Opt(size, 0))}
        End Function

        ''' <summary>The .NET type of a column for this field's DAO data type.</summary>
        Friend Function ClrType() As System.Type
            Select Case Type
                Case 1 : Return GetType(Boolean)
                Case 2 : Return GetType(Byte)
                Case 3 : Return GetType(Short)
                Case 4 : Return GetType(Integer)
                Case 5, 19, 20 : Return GetType(Decimal)
                Case 6 : Return GetType(Single)
                Case 7, 21 : Return GetType(Double)
                Case 8, 22, 23 : Return GetType(Date)
                Case 9, 11, 17 : Return GetType(Byte())
                Case 10, 12, 18 : Return GetType(String)
                Case 15 : Return GetType(Guid)
                Case 16 : Return GetType(Long)
                Case Else : Return GetType(Object)
            End Select
        End Function

        ''' <summary>In a recordset, the current record's value (DBNull when null); elsewhere the value set.</summary>
        Public Property Value As Object
            Get
                If Rs Is Nothing Then Return _value
                Return Rs.Row(Name)
            End Get
            Set(value As Object)
                If Rs Is Nothing Then _value = value Else Rs.Row(Name) = If(value, DBNull.Value)
            End Set
        End Property

        Public ReadOnly Property OriginalValue As Object
            Get
                If Rs Is Nothing Then Return _value
                Dim r = Rs.Row
                Return If(r.HasVersion(DataRowVersion.Original), r(Name, DataRowVersion.Original), r(Name))
            End Get
        End Property

        Public ReadOnly Property VisibleValue As Object
            Get
                Return Value
            End Get
        End Property

        Public ReadOnly Property DataUpdatable As Boolean
            Get
                Return Rs Is Nothing OrElse Rs.Updatable
            End Get
        End Property

        Public ReadOnly Property FieldSize As Integer
            Get
                Dim v = Value
                Return If(TypeOf v Is Byte(), DirectCast(v, Byte()).Length, Len(If(IsDBNull(v), "", CStr(v))))
            End Get
        End Property

        Public Sub AppendChunk(val As Object)
            Dim v = Value
            If TypeOf val Is Byte() Then
                Value = If(TypeOf v Is Byte(), DirectCast(v, Byte()).Concat(DirectCast(val, Byte())).ToArray, val)
            Else
                Value = If(v Is Nothing OrElse IsDBNull(v), "", CStr(v)) & CStr(val)
            End If
        End Sub

        Public Function GetChunk(offset As Integer, bytes As Integer) As Object
            Dim v = Value
            If TypeOf v Is Byte() Then Return DirectCast(v, Byte()).Skip(offset).Take(bytes).ToArray
            Return Mid(If(IsDBNull(v), "", CStr(v)), offset + 1, bytes)
        End Function
    End Class

    Public Class Index : Inherits _Index : End Class

    Public Class _Index
        Inherits _DAO
        ''' <summary>A Fields collection, or the names set as text ("a;-b").</summary>
        Public Property Fields As Object = New Fields
        Public Property Clustered As Boolean
        Public Property IgnoreNulls As Boolean
        Public Property Primary As Boolean
        Public Property Required As Boolean
        Public Property Unique As Boolean
        Public Property Foreign As Boolean
        Public Property DistinctCount As Integer

        Public Function CreateField(Optional name As Object = Nothing, Optional type As Object = Nothing, Optional size As Object = Nothing) As Field
            Return Field.Create(name, type, size)
        End Function

        Friend Function FieldNames() As String()
            Dim names = If(TypeOf Fields Is String, CStr(Fields).Split(";"c), DirectCast(Fields, Fields).List.Select(Function(f) f.Name))
            Return names.Select(Function(n) n.Trim("+"c, "-"c, " "c)).ToArray
        End Function
    End Class

    Public Class Relation : Inherits _Relation : End Class

    Public Class _Relation
        Inherits _DAO
        Public ReadOnly Property Fields As New Fields
        Public Property Attributes As Integer
        Public Property Table As String = ""
        Public Property ForeignTable As String = ""
        Public Property PartialReplica As Boolean

        Public Function CreateField(Optional name As Object = Nothing, Optional type As Object = Nothing, Optional size As Object = Nothing) As Field
            Return Field.Create(name, type, size)
        End Function
    End Class

    Public Class QueryDef : Inherits _QueryDef : End Class

    Public Class _QueryDef
        Inherits _DAO
        Friend Db As Database
        Private _sql As String = ""
        Public ReadOnly Property Fields As New Fields
        Public ReadOnly Property Parameters As New Parameters
        Public Property CacheSize As Integer
        Public Property Connect As String = ""
        Public Property MaxRecords As Integer
        Public Property ODBCTimeout As Short
        Public Property Prepare As Object
        Public Property ReturnsRecords As Boolean = True
        Public Property Type As Short
        Public Property Updatable As Boolean = True
        Public Property RecordsAffected As Integer
        Public Property StillExecuting As Boolean
        Public Property DateCreated As Object = Date.Now
        Public Property LastUpdated As Object = Date.Now

        ''' <summary>A leading "PARAMETERS name type, ...;" clause fills Parameters.</summary>
        Public Property SQL As String
            Get
                Return _sql
            End Get
            Set(value As String)
                _sql = If(value, "")
                LastUpdated = Date.Now
                Parameters.List.Clear()
                Dim m = Regex.Match(_sql, "^\s*PARAMETERS\s+([^;]*);", RegexOptions.IgnoreCase)
                If Not m.Success Then Return
                For Each p In m.Groups(1).Value.Split(","c)
                    ' Only the name is taken from each declaration, and the declared type is not
                    ' parsed, so Type stays 0, where DAO reports the declared type.
                    Parameters.List.Add(New Parameter With {.Name = Regex.Match(p, "^\s*(\[[^\]]*\]|\S+)").Value.Trim.Trim("["c, "]"c)})
                Next
            End Set
        End Property

        Public Sub Cancel()
        End Sub

        Public Sub Close()
        End Sub

        Public Sub Execute(Optional options As Object = Nothing)
            Db.Execute(Resolved(), options)
            RecordsAffected = Db.RecordsAffected
        End Sub

        Public Function OpenRecordset(Optional type As Object = Nothing, Optional options As Object = Nothing, Optional lockEdit As Object = Nothing) As Recordset
            Return Db.OpenRecordset(Resolved(), type, options, lockEdit)
        End Function

        ''' <summary>The SQL less its PARAMETERS clause, each parameter name replaced by its value as a literal.</summary>
        Friend Function Resolved() As String
            Dim s = Regex.Replace(_sql, "^\s*PARAMETERS\s+[^;]*;", "", RegexOptions.IgnoreCase)
            For Each p In Parameters.List
                Dim v = p.Value, inv = Globalization.CultureInfo.InvariantCulture
                ' A parameter never given a value is written as NULL, so the query still runs,
                ' whereas DAO refuses to run a query whose parameters are left unset.
                Dim lit = If(v Is Nothing OrElse IsDBNull(v), "NULL", If(TypeOf v Is String, "'" & CStr(v).Replace("'", "''") & "'",
                    If(TypeOf v Is Date, CDate(v).ToString("\#MM\/dd\/yyyy HH:mm:ss\#", inv), Convert.ToString(v, inv))))
                ' The name is replaced wherever it stands as a whole word, inside quoted text in
                ' the SQL too, which DAO does not do.
                s = Regex.Replace(s, "\[" & Regex.Escape(p.Name) & "\]|\b" & Regex.Escape(p.Name) & "\b", Function(m) lit, RegexOptions.IgnoreCase)
            Next
            Return s
        End Function
    End Class

    ''' <summary>
    ''' Moves over the rows of a table (those meeting its WHERE criteria, in its ORDER BY order).
    ''' AddNew and Edit fill a buffer row that Update stores. A bookmark is the row's position.
    ''' </summary>
    Public Class Recordset
        Inherits _DAO
        Friend Db As Database
        Private ReadOnly _def As _TableDef, _where As String, _order As String
        Private _rows As List(Of DataRow)
        Private _pos As Integer
        Private _buffer As DataRow
        Private _connection As Connection
        Public ReadOnly Property Fields As New Fields
        Public Property Type As Short
        Public Property EditMode As Short
        Public Property NoMatch As Boolean
        Public Property LastModified As Byte()
        Public Property Filter As String = ""
        Public Property Sort As String = ""
        Public Property Index As String = ""
        Public Property LockEdits As Boolean = True
        Public Property CacheSize As Integer
        Public Property CacheStart As Byte()
        Public Property BatchSize As Integer
        Public Property BatchCollisionCount As Integer
        Public Property BatchCollisions As Object
        Public Property UpdateOptions As Integer
        Public Property RecordStatus As Short
        Public Property StillExecuting As Boolean
        Public Property Bookmarkable As Boolean = True
        Public Property Restartable As Boolean = True
        Public Property Transactions As Boolean = True
        Public Property Updatable As Boolean = True

        Friend Sub New(def As _TableDef, db As Database, where As String, order As String)
            _def = def : Me.Db = db : _where = where : _order = order
            Dim t = def.Data
            For Each f In def.Fields.List
                Fields.Append(New Field With {.Name = f.Name, .Type = f.Type, .Size = f.Size, .Attributes = f.Attributes, .SourceTable = def.Name, .SourceField = f.Name, .Rs = Me})
            Next
            Requery()
        End Sub

        Friend ReadOnly Property Row As DataRow
            Get
                If _buffer IsNot Nothing Then Return _buffer
                If BOF OrElse EOF Then Throw New InvalidOperationException("No current record.")
                Return _rows(_pos)
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return _pos < 0 OrElse _rows.Count = 0
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return _pos >= _rows.Count OrElse _rows.Count = 0
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        Public Property AbsolutePosition As Integer
            Get
                Return If(BOF OrElse EOF, -1, _pos)
            End Get
            Set(value As Integer)
                Go(value)
            End Set
        End Property

        Public Property PercentPosition As Single
            Get
                Return If(_rows.Count = 0, 0, CSng(Math.Max(_pos, 0) * 100 / _rows.Count))
            End Get
            Set(value As Single)
                Go(CInt(Math.Floor(value * _rows.Count / 100)))
            End Set
        End Property

        Public Property Bookmark As Byte()
            Get
                ' A bookmark is only the position, so after a Delete, or a Requery that changes
                ' the rows, an older bookmark may lead to another record; a DAO bookmark stays
                ' with its record.
                Return BitConverter.GetBytes(_pos)
            End Get
            Set(value As Byte())
                Go(BitConverter.ToInt32(value, 0))
            End Set
        End Property

        Public ReadOnly Property Indexes As Indexes
            Get
                Return _def.Indexes
            End Get
        End Property

        Public ReadOnly Property DateCreated As Object
            Get
                Return _def.DateCreated
            End Get
        End Property

        Public ReadOnly Property LastUpdated As Object
            Get
                Return _def.LastUpdated
            End Get
        End Property

        Public ReadOnly Property ValidationRule As String
            Get
                Return _def.ValidationRule
            End Get
        End Property

        Public ReadOnly Property ValidationText As String
            Get
                Return _def.ValidationText
            End Get
        End Property

        Public Property Connection As Connection
            Get
                If _connection Is Nothing AndAlso Db IsNot Nothing Then Return Db.Connection
                Return _connection
            End Get
            Set(value As Connection)
                _connection = value
            End Set
        End Property

        ''' <summary>Moving drops a pending AddNew or Edit.</summary>
        Private Sub Go(p As Integer)
            CancelUpdate()
            ' Positions past either end are clamped to BOF or EOF with no error, whereas DAO
            ' reports that there is no current record for MoveNext at EOF, MovePrevious at BOF, or
            ' MoveFirst and MoveLast on an empty set.
            _pos = Math.Max(-1, Math.Min(p, _rows.Count))
        End Sub

        Public Sub MoveFirst()
            Go(0)
        End Sub

        Public Sub MoveLast(Optional options As Integer = 0)
            Go(_rows.Count - 1)
        End Sub

        Public Sub MoveNext()
            Go(_pos + 1)
        End Sub

        Public Sub MovePrevious()
            Go(_pos - 1)
        End Sub

        Public Sub Move(rows As Integer, Optional startBookmark As Object = Nothing)
            Dim b = Opt(startBookmark)
            Go(If(b Is Nothing, _pos, BitConverter.ToInt32(DirectCast(b, Byte()), 0)) + rows)
        End Sub

        Public Sub AddNew()
            CancelUpdate()
            _buffer = _def.Data.NewRow
            EditMode = 2
        End Sub

        Public Sub Edit()
            CancelUpdate()
            _buffer = Row
            _buffer.BeginEdit()
            EditMode = 1
        End Sub

        Public Sub Update(Optional updateType As Integer = 1, Optional force As Boolean = False)
            If EditMode = 0 Then Throw New InvalidOperationException("Update without AddNew or Edit.")
            If EditMode = 2 Then
                ' Required, AllowZeroLength and ValidationRule are not checked before the row is
                ' stored, while DAO refuses a record that breaks them.
                _def.Data.Rows.Add(_buffer)
                _rows.Add(_buffer)
            Else
                _buffer.EndEdit()
            End If
            _def.LastUpdated = Date.Now
            LastModified = BitConverter.GetBytes(_rows.IndexOf(_buffer))
            _buffer = Nothing
            EditMode = 0
        End Sub

        Public Sub CancelUpdate(Optional updateType As Integer = 1)
            If EditMode = 1 Then _buffer.CancelEdit()
            _buffer = Nothing
            EditMode = 0
        End Sub

        ''' <summary>The record before the deleted one becomes current, so MoveNext reaches the one after.</summary>
        Public Sub Delete()
            CancelUpdate()
            _def.Data.Rows.Remove(Row)
            _rows.RemoveAt(_pos)
            ' DAO instead leaves the deleted record current, so reading its fields fails until a
            ' move; here the previous record can be read at once.
            _pos -= 1
        End Sub

        Public Sub Requery(Optional newQueryDef As Object = Nothing)
            _rows = _def.Data.Select(_where, _order).ToList
            Go(0)
        End Sub

        Public Sub Close()
            CancelUpdate()
            If Db IsNot Nothing Then Db.Recordsets.List.Remove(Me)
        End Sub

        Public Function Clone() As Recordset
            ' The clone starts on its first row, whereas a DAO clone has no current record until
            ' it is moved.
            Return New Recordset(_def, Db, _where, _order) With {.Name = Name, .Type = Type, ._rows = New List(Of DataRow)(_rows)}
        End Function

        ''' <summary>A recordset of these rows under the Filter and Sort set here.</summary>
        Public Function OpenRecordset(Optional type As Object = Nothing, Optional options As Object = Nothing) As Recordset
            Dim where = If(Filter = "", _where, If(_where = "", Filter, "(" & _where & ") AND (" & Filter & ")"))
            Return New Recordset(_def, Db, where, If(Sort = "", _order, Sort)) With {.Name = Name, .Type = CShort(Opt(type, Type))}
        End Function

        Public Function CopyQueryDef() As QueryDef
            Return New QueryDef With {.Db = Db, .SQL = Name}
        End Function

        Public Function GetRows(Optional numRows As Object = Nothing) As Object
            Dim n = Math.Max(0, Math.Min(CInt(Opt(numRows, 1)), _rows.Count - Math.Max(_pos, 0)))
            Dim a(Fields.Count - 1, n - 1) As Object
            For r = 0 To n - 1
                For c = 0 To Fields.Count - 1
                    a(c, r) = _rows(_pos + r)(Fields(c).Name)
                Next
            Next
            Go(_pos + n)
            Return a
        End Function

        Public Sub FindFirst(criteria As String)
            Find(criteria, 0, 1)
        End Sub

        Public Sub FindLast(criteria As String)
            Find(criteria, _rows.Count - 1, -1)
        End Sub

        Public Sub FindNext(criteria As String)
            Find(criteria, _pos + 1, 1)
        End Sub

        Public Sub FindPrevious(criteria As String)
            Find(criteria, _pos - 1, -1)
        End Sub

        Private Sub Find(criteria As String, start As Integer, stepBy As Integer)
            Dim hits As New HashSet(Of DataRow)(_def.Data.Select(criteria))
            For i = start To If(stepBy > 0, _rows.Count - 1, 0) Step stepBy
                If hits.Contains(_rows(i)) Then
                    Go(i)
                    NoMatch = False
                    Return
                End If
            Next
            NoMatch = True
        End Sub

        ''' <summary>
        ''' Finds, on the fields of the index named by Index, the lowest key that meets "=", "&gt;="
        ''' or "&gt;", or the highest that meets "&lt;=" or "&lt;".
        ''' </summary>
        Public Sub Seek(comparison As String, ParamArray keys() As Object)
            ' Seek scans the recordset's own rows on any recordset type; DAO allows it only on a
            ' table-type recordset, where it uses the index itself.
            Dim cols = _def.Indexes(Index).FieldNames
            keys = keys.TakeWhile(Function(k) Opt(k) IsNot Nothing).ToArray
            Dim found = -1
            For i = 0 To _rows.Count - 1
                Dim c = KeyCompare(_rows(i), cols, keys)
                If (c = 0 AndAlso comparison.Contains("=")) OrElse (c < 0 AndAlso comparison.StartsWith("<")) OrElse (c > 0 AndAlso comparison.StartsWith(">")) Then
                    If found < 0 Then
                        found = i
                    Else
                        Dim best = _rows(found)
                        Dim d = KeyCompare(_rows(i), cols, cols.Take(keys.Length).Select(Function(n) best(n)).ToArray)
                        If If(comparison.StartsWith("<"), d > 0, d < 0) Then found = i
                    End If
                End If
            Next
            NoMatch = found < 0
            If found >= 0 Then Go(found)
        End Sub

        Private Shared Function KeyCompare(r As DataRow, cols() As String, keys() As Object) As Integer
            For i = 0 To keys.Length - 1
                ' A null key sorts below every value, as in an index.
                Dim a = r(cols(i)), b = keys(i)
                If IsDBNull(a) OrElse IsDBNull(b) Then
                    If IsDBNull(a) <> IsDBNull(b) Then Return If(IsDBNull(a), -1, 1)
                ElseIf a < b Then
                    Return -1
                ElseIf a > b Then
                    Return 1
                End If
            Next
            Return 0
        End Function

        ' One result set, read at once: nothing to cancel, cache or fetch next.
        Public Function NextRecordset() As Boolean
            Return False
        End Function

        Public Sub Cancel()
        End Sub

        Public Sub FillCache(Optional rows As Object = Nothing, Optional startBookmark As Object = Nothing)
        End Sub
    End Class

End Namespace
