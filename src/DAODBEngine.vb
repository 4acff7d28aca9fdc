' Wraps the DAO engine object, the entry point for opening databases and connections, creating
' workspaces and databases, and running engine-wide transactions and maintenance. Each method
' forwards to the COM engine, several of them through the DAO._DBEngine interface via DirectCast,
' and optional arguments pass through Functions.FixMissing first. Errors and Workspaces are
' wrapped on first access and cached. Opened or created objects get a fresh wrapper on each call.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<DefaultProperty("Item")> _
<VB6Object("DAO.DBEngine")> _
Public Class DAODBEngine
    Inherits DAOObject

    ''' <summary>
    ''' Assigned once by a constructor; every member calls through it, so a Nothing engine makes
    ''' each call throw NullReferenceException.
    ''' </summary>
    Private ReadOnly _obj As DAO.DBEngine

    Private _errors As DAOErrors
    Private _workspaces As DAOWorkspaces

    ''' <summary>
    ''' If the ProgId is not registered, CreateObject raises an exception and no instance is made; a
    ''' returned object that does not implement DAO.DBEngine fails the DirectCast.
    ''' </summary>
    Public Sub New()
        ' Creates the DAO 3.6 engine object by its ProgId at run time.
        Me.New(DirectCast(CreateObject("DAO.DBEngine.36"), DAO.DBEngine))
    End Sub

    Friend Sub New(ByVal obj As DAO.DBEngine)
        _obj = obj
    End Sub

    ''' <summary>
    ''' BeginTrans, CommitTrans and Rollback act on the engine object rather than on any one
    ''' database wrapper; nothing in this class tracks whether a transaction is open.
    ''' </summary>
    Public Sub BeginTrans()
        _obj.BeginTrans()
    End Sub

    Public Function CreateDatabase(ByVal name As String, ByVal locale As String, Optional ByVal [option] As Object = Nothing) As DAODatabase
        ' The returned DAODatabase has no connection and is not placed in any Databases wrapper
        ' cache.
        Dim obj As DAO.Database = DirectCast(_obj, DAO._DBEngine).CreateDatabase(name, locale, Functions.FixMissing([option]))
        Dim database As New DAODatabase(obj)
        Return database
    End Function

    Public Function CreateWorkspace(ByVal name As String, ByVal userName As String, ByVal password As String, Optional ByVal useType As Object = Nothing) As DAOWorkspace
        Dim obj As DAO.Workspace = DirectCast(_obj, DAO._DBEngine).CreateWorkspace(name, userName, password, Functions.FixMissing(useType))
        Dim workspace As New DAOWorkspace(obj)
        Return workspace
    End Function

    ''' <summary>
    ''' The option is passed unchanged; 0 is the default, and dbForceOSFlush (1) in DAOEnums is the
    ''' one named value.
    ''' </summary>
    Public Sub CommitTrans(Optional ByVal [option] As Integer = 0)
        DirectCast(_obj, DAO._DBEngine).CommitTrans([option])
    End Sub

    Public Sub CompactDatabase(ByVal srcName As String, ByVal dstName As String, Optional ByVal dstLocale As Object = Nothing, Optional ByVal options As Object = Nothing, _
                               Optional ByVal srcLocale As Object = Nothing)
        DirectCast(_obj, DAO._DBEngine).CompactDatabase(srcName, dstName, Functions.FixMissing(dstLocale), Functions.FixMissing(options), Functions.FixMissing(srcLocale))
    End Sub

    Public Sub FreeLocks()
        _obj.FreeLocks()
    End Sub

    Protected Friend Overrides Function GetObject() As Object
        Return _obj
    End Function

    Public Sub Idle(Optional ByVal action As Object = Nothing)
        DirectCast(_obj, DAO._DBEngine).Idle(Functions.FixMissing(action))
    End Sub

    Public Function ISAMStats(ByVal statNum As Integer, Optional ByVal reset As Object = Nothing) As Integer
        ' Returns the engine's statistic for statNum; reset goes through FixMissing like the other
        ' optionals.
        Return DirectCast(_obj, DAO._DBEngine).ISAMStats(statNum, Functions.FixMissing(reset))
    End Function

    ''' <summary>
    ''' connect is a String, yet it still passes through FixMissing, like the Object optionals.
    ''' </summary>
    Public Function OpenConnection(ByVal name As String, Optional ByVal options As Object = Nothing, Optional ByVal [readOnly] As Object = Nothing, Optional ByVal connect As String = Nothing) As DAOConnection
        Dim obj As DAO.Connection = DirectCast(_obj, DAO._DBEngine).OpenConnection(name, Functions.FixMissing(options), Functions.FixMissing([readOnly]), Functions.FixMissing(connect))
        Dim connection As New DAOConnection(obj)
        Return connection
    End Function

    Public Function OpenDatabase(ByVal name As String, Optional ByVal options As Object = Nothing, Optional ByVal [readOnly] As Object = Nothing, Optional ByVal connect As String = Nothing) As DAODatabase
        Dim obj As DAO.Database = DirectCast(_obj, DAO._DBEngine).OpenDatabase(name, Functions.FixMissing(options), Functions.FixMissing([readOnly]), Functions.FixMissing(connect))
        Dim database As New DAODatabase(obj)
        Return database
    End Function

    Public Sub RegisterDatabase(ByVal dsn As String, ByVal driver As String, ByVal silent As Boolean, ByVal sttributes As String)
        _obj.RegisterDatabase(dsn, driver, silent, sttributes)
    End Sub

    Public Sub RepairDatabase(ByVal name As String)
        _obj.RepairDatabase(name)
    End Sub

    Public Sub Rollback()
        _obj.Rollback()
    End Sub

    Public Sub SetDataAccessOption(ByVal [option] As Short, ByVal value As Object)
        _obj.SetDataAccessOption([option], value)
    End Sub

    Public Sub SetDefaultWorkspace(ByVal name As String, ByVal password As String)
        _obj.SetDefaultWorkspace(name, password)
    End Sub

    Public Sub SetOption(ByVal [option] As Integer, ByVal value As Object)
        _obj.SetOption([option], value)
    End Sub

    ''' <summary>
    ''' Write-only: there is no getter, so the default password cannot be read back through this
    ''' wrapper.
    ''' </summary>
    Public WriteOnly Property DefaultPassword() As String
        Set(ByVal value As String)
            _obj.DefaultPassword = value
        End Set
    End Property

    Public Property DefaultType() As Integer
        Get
            Return _obj.DefaultType
        End Get
        Set(ByVal value As Integer)
            _obj.DefaultType = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only, like DefaultPassword.
    ''' </summary>
    Public WriteOnly Property DefaultUser() As String
        Set(ByVal value As String)
            _obj.DefaultUser = value
        End Set
    End Property

    ''' <summary>
    ''' Cached after first access, so the same DAOErrors and its wrapper cache serve the engine for
    ''' its lifetime.
    ''' </summary>
    Public ReadOnly Property Errors() As DAOErrors
        Get
            If _errors Is Nothing Then
                _errors = New DAOErrors(_obj.Errors)
            End If

            Return _errors
        End Get
    End Property

    Public Property IniPath() As String
        Get
            Return _obj.IniPath
        End Get
        Set(ByVal value As String)
            _obj.IniPath = value
        End Set
    End Property

    ''' <summary>
    ''' Default member with DispId 0: engine(x) is Workspaces(x), a workspace looked up by index or
    ''' name.
    ''' </summary>
    <DispId(0)> _
    Default Public ReadOnly Property Item(ByVal indexOrName As Object) As DAOWorkspace
        Get
            Return Me.Workspaces.Item(indexOrName)
        End Get
    End Property

    Public Property LoginTimeout() As Short
        Get
            Return _obj.LoginTimeout
        End Get
        Set(ByVal value As Short)
            _obj.LoginTimeout = value
        End Set
    End Property

    Public Property SystemDB() As String
        Get
            Return _obj.SystemDB
        End Get
        Set(ByVal value As String)
            _obj.SystemDB = value
        End Set
    End Property

    Public ReadOnly Property Version() As String
        Get
            Return _obj.Version
        End Get
    End Property

    Public ReadOnly Property Workspaces() As DAOWorkspaces
        Get
            If _workspaces Is Nothing Then
                _workspaces = New DAOWorkspaces(_obj.Workspaces)
            End If

            Return _workspaces
        End Get
    End Property
End Class
