' Wraps a DAO.Connection, forwarding its methods and properties to the COM object and returning
' wrapper types for what it produces. Child collections and the owning database are wrapped lazily
' and cached in fields, so each property returns the same wrapper on every call. When
' DAODatabase.Connection builds it, the database wrapper is passed in, letting the two refer to
' each other without creating duplicates.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<DebuggerDisplay("Name={Name}")> _
<DefaultProperty("Item")> _
<VB6Object("DAO.Connection")> _
Public Class DAOConnection
    Private ReadOnly _obj As DAO.Connection

    ''' <summary>
    ''' Set by the two-argument constructor or on the first read of Database, and never reset
    ''' afterwards.
    ''' </summary>
    Private _database As DAODatabase

    Private _querydefs As DAOQueryDefs
    Private _recordsets As DAORecordsets

    Friend Sub New(ByVal obj As DAO.Connection)
        _obj = obj
    End Sub

    Friend Sub New(ByVal obj As DAO.Connection, ByVal database As DAODatabase)
        _obj = obj
        _database = database
    End Sub

    Public Sub Cancel()
        _obj.Cancel()
    End Sub

    Public Sub Close()
        _obj.Close()
    End Sub

    ''' <summary>
    ''' Each call builds a new wrapper, and it is not added to the cache behind QueryDefs.
    ''' </summary>
    Public Function CreateQueryDef(Optional ByVal name As Object = Nothing, Optional ByVal sqlText As Object = Nothing) As DAOQueryDef
        ' Optional arguments go through Functions.FixMissing before the COM call, as in the other
        ' forwarding methods.
        Dim obj As DAO.QueryDef = _obj.CreateQueryDef(Functions.FixMissing(name), Functions.FixMissing(sqlText))
        Dim newQueryDef As New DAOQueryDef(obj)
        Return newQueryDef
    End Function

    Public Sub Execute(ByVal query As String, Optional ByVal options As Object = Nothing)
        _obj.Execute(query, Functions.FixMissing(options))
    End Sub

    Protected Friend Function GetObject() As Object
        Return _obj
    End Function

    ''' <summary>
    ''' As with CreateQueryDef, the returned wrapper is separate from any held by Recordsets.
    ''' </summary>
    Public Function OpenRecordset(ByVal name As String, Optional ByVal type As Object = Nothing, Optional ByVal options As Object = Nothing, Optional ByVal lockEdit As Object = Nothing) As DAORecordset
        Dim obj As DAO.Recordset = _obj.OpenRecordset(name, Functions.FixMissing(type), Functions.FixMissing(options), Functions.FixMissing(lockEdit))
        Dim newRecordSet As New DAORecordset(obj)
        Return newRecordSet
    End Function

    Public ReadOnly Property Connect() As String
        Get
            Return _obj.Connect
        End Get
    End Property

    Public ReadOnly Property Database() As DAODatabase
        Get
            If _database Is Nothing Then
                ' Passing Me makes the new DAODatabase return this connection from its Connection
                ' property instead of wrapping another one.
                _database = New DAODatabase(_obj.Database, Me)
            End If

            Return _database
        End Get
    End Property

    ''' <summary>
    ''' Default member with DispId 0 for late-bound callers; indexing a connection is a lookup in
    ''' QueryDefs by index or name.
    ''' </summary>
    <DispId(0)> _
    Default Public ReadOnly Property Item(ByVal indexOrName As Object) As DAOQueryDef
        Get
            Return Me.QueryDefs.Item(indexOrName)
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _obj.Name
        End Get
    End Property

    Public ReadOnly Property QueryDefs() As DAOQueryDefs
        Get
            If _querydefs Is Nothing Then
                _querydefs = New DAOQueryDefs(_obj.QueryDefs)
            End If

            Return _querydefs
        End Get
    End Property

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

    Public ReadOnly Property StillExecuting() As Boolean
        Get
            Return _obj.StillExecuting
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
End Class
