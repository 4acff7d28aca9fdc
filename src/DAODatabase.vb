' Wraps a DAO.Database, forwarding calls to the COM object and handing back wrapper types. The
' QueryDefs, Recordsets, Relations and TableDefs collections and the owning connection are wrapped
' on first access and cached, so later reads return the same instances. The Create methods and
' OpenRecordset instead build an unshared wrapper on each call. A database may be built with its
' DAOConnection, and Connection passes itself when wrapping, so the pair share one wrapper each.
' Release lets go of the COM object, so it belongs after all other use.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<DebuggerDisplay("Name={Name}")> _
<DefaultProperty("Item")> _
<VB6Object("DAO.Database")> _
Public Class DAODatabase
    Inherits DAOObject

    ''' <summary>
    ''' Never reassigned after construction; every forwarding member goes through it.
    ''' </summary>
    Private ReadOnly _obj As DAO.Database

    ''' <summary>
    ''' Nothing after the one-argument constructor until Connection is first read.
    ''' </summary>
    Private _connection As DAOConnection

    Private _recordsets As DAORecordsets
    Private _querydefs As DAOQueryDefs
    Private _relations As DAORelations
    Private _tabledefs As DAOTableDefs

    Friend Sub New(ByVal obj As DAO.Database)
        ' Delegates with Nothing, leaving the connection to be wrapped lazily.
        Me.New(obj, Nothing)
    End Sub

    Friend Sub New(ByVal obj As DAO.Database, ByVal connection As DAOConnection)
        _obj = obj
        _connection = connection
    End Sub

    Public Sub Close()
        _obj.Close()
    End Sub

    ''' <summary>
    ''' The wrapper is new and separate from any that the QueryDefs cache holds.
    ''' </summary>
    Public Function CreateQueryDef(Optional ByVal name As Object = Nothing, Optional ByVal sqlText As Object = Nothing) As DAOQueryDef
        Dim obj As DAO.QueryDef = _obj.CreateQueryDef(Functions.FixMissing(name), Functions.FixMissing(sqlText))
        Dim newQueryDef As New DAOQueryDef(obj)
        Return newQueryDef
    End Function

    ''' <summary>
    ''' Each optional goes through FixMissing; the relation wrapper returned is not registered in
    ''' the Relations cache.
    ''' </summary>
    Public Function CreateRelation(Optional ByVal name As Object = Nothing, Optional ByVal table As Object = Nothing, Optional ByVal foreignTable As Object = Nothing, Optional ByVal attributes As Object = Nothing) As DAORelation
        Dim obj As DAO.Relation = _obj.CreateRelation(Functions.FixMissing(name), Functions.FixMissing(table), Functions.FixMissing(foreignTable), Functions.FixMissing(attributes))
        Dim newRelation As New DAORelation(obj)
        Return newRelation
    End Function

    ''' <summary>
    ''' Same pattern for table definitions: four optionals through FixMissing and a fresh
    ''' DAOTableDef on each call.
    ''' </summary>
    Public Function CreateTableDef(Optional ByVal name As Object = Nothing, Optional ByVal attributes As Object = Nothing, Optional ByVal sourceTableName As Object = Nothing, _
                                   Optional ByVal connect As Object = Nothing) As DAOTableDef
        Dim obj As DAO.TableDef = _obj.CreateTableDef(Functions.FixMissing(name), Functions.FixMissing(attributes), Functions.FixMissing(sourceTableName), Functions.FixMissing(connect))
        Dim newTableDef As New DAOTableDef(obj)
        Return newTableDef
    End Function

    ''' <summary>
    ''' Forwards the query text unchanged; options passes through FixMissing, so an omitted argument
    ''' is handled there.
    ''' </summary>
    Public Sub Execute(ByVal query As String, Optional ByVal options As Object = Nothing)
        _obj.Execute(query, Functions.FixMissing(options))
    End Sub

    Protected Friend Overrides Function GetObject() As Object
        Return _obj
    End Function

    Public Sub MakeReplica(ByVal pathName As String, ByVal description As String, Optional ByVal options As Object = Nothing)
        _obj.MakeReplica(pathName, description, Functions.FixMissing(options))
    End Sub

    Public Sub NewPassword(ByVal bstrOld As String, ByVal bstrNew As String)
        _obj.NewPassword(bstrOld, bstrNew)
    End Sub

    ''' <summary>
    ''' Every call opens a new DAO recordset and a new wrapper, separate from the Recordsets cache.
    ''' </summary>
    Public Function OpenRecordset(ByVal name As String, Optional ByVal type As Object = Nothing, Optional ByVal options As Object = Nothing, Optional ByVal lockEdit As Object = Nothing) As DAORecordset
        Dim obj As DAO.Recordset = _obj.OpenRecordset(name, Functions.FixMissing(type), Functions.FixMissing(options), Functions.FixMissing(lockEdit))
        Dim newRecordSet As New DAORecordset(obj)
        Return newRecordSet
    End Function

    Public Sub PopulatePartial(ByVal dbPathName As String)
        _obj.PopulatePartial(dbPathName)
    End Sub

    Friend Sub Release()
        ' Marshal.ReleaseComObject decrements the runtime wrapper's reference count; once it
        ' reaches zero, any further member call on this instance throws InvalidComObjectException.
        Marshal.ReleaseComObject(_obj)
    End Sub

    Public Sub Synchronize(ByVal dbPathName As String, Optional ByVal exchangeType As Object = Nothing)
        _obj.Synchronize(dbPathName, Functions.FixMissing(exchangeType))
    End Sub

    ''' <summary>
    ''' Hidden only from debugger variable windows; the property still works when called.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property CollatingOrder() As Integer
        Get
            Return _obj.CollatingOrder
        End Get
    End Property

    ''' <summary>
    ''' Read-write here, while DAOConnection exposes Connect read-only.
    ''' </summary>
    Public Property Connect() As String
        Get
            Return _obj.Connect
        End Get
        Set(ByVal value As String)
            _obj.Connect = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property Connection() As DAOConnection
        Get
            If _connection Is Nothing Then
                ' Passing Me lets the new DAOConnection return this database from its Database
                ' property rather than wrapping another.
                _connection = New DAOConnection(_obj.Connection, Me)
            End If

            Return _connection
        End Get
    End Property

    ''' <summary>
    ''' The getter always throws NotSupportedException, so reading Containers fails whatever the
    ''' database state.
    ''' </summary>
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property Containers() As Object
        Get
            Throw New NotSupportedException
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public Property DesignMasterID() As String
        Get
            Return _obj.DesignMasterID
        End Get
        Set(ByVal value As String)
            _obj.DesignMasterID = value
        End Set
    End Property

    ''' <summary>
    ''' Default member with DispId 0: db(x) is TableDefs(x), a table definition by index or name.
    ''' </summary>
    <DispId(0)> _
    Default Public ReadOnly Property Item(ByVal indexOrName As Object) As DAOTableDef
        Get
            Return Me.TableDefs.Item(indexOrName)
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _obj.Name
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property QueryDefs() As DAOQueryDefs
        Get
            ' Created once from _obj.QueryDefs; DAOCollection refreshes its contents when it is
            ' enumerated or indexed.
            If _querydefs Is Nothing Then
                _querydefs = New DAOQueryDefs(_obj.QueryDefs)
            End If

            Return _querydefs
        End Get
    End Property

    ''' <summary>
    ''' Short, so assigned values must lie between -32,768 and 32,767.
    ''' </summary>
    Public Property QueryTimeout() As Short
        Get
            Return _obj.QueryTimeout
        End Get
        Set(ByVal value As Short)
            _obj.QueryTimeout = value
        End Set
    End Property

    Public ReadOnly Property RecordsAffected() As Integer
        Get
            Return _obj.RecordsAffected
        End Get
    End Property

    Public ReadOnly Property Recordsets() As DAORecordsets
        Get
            If _recordsets Is Nothing Then
                _recordsets = New DAORecordsets(_obj.Recordsets)
            End If

            Return _recordsets
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property Relations() As DAORelations
        Get
            If _relations Is Nothing Then
                _relations = New DAORelations(_obj.Relations)
            End If

            Return _relations
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property ReplicaID() As String
        Get
            Return _obj.ReplicaID
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property TableDefs() As DAOTableDefs
        Get
            ' Backs the default Item property, so the first indexing of the database also creates
            ' this cache.
            If _tabledefs Is Nothing Then
                _tabledefs = New DAOTableDefs(_obj.TableDefs)
            End If

            Return _tabledefs
        End Get
    End Property

    Public ReadOnly Property Transactions() As Boolean
        Get
            Return _obj.Transactions
        End Get
    End Property

    Public ReadOnly Property Updatable() As Boolean
        Get
            Return _obj.Updatable
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public ReadOnly Property Version() As String
        Get
            Return _obj.Version
        End Get
    End Property
End Class
