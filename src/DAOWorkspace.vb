' Wraps a DAO workspace object in a VB6-shaped class, and exposes the DAO workspaces collection as
' a collection of those wrappers. Nearly every member forwards straight to the wrapped COM object.
' The exceptions are Connections and Databases, which build their wrapper collections on first
' read and reuse them afterwards, so databases and connections opened here are handed back through
' those cached collections. CreateGroup, CreateUser, Groups and Users always throw
' NotSupportedException. DAOWorkspaces gives its generic base class the raw collection, item
' lookup by index or name, and a factory that wraps each raw workspace in a new DAOWorkspace.
Imports System.Collections
Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' The default member is Item, so indexing a workspace directly reads one of its open databases.
''' </summary>
<DefaultProperty("Item")> <VB6Object("DAO.Workspace")> Public Class DAOWorkspace
    Inherits DAOObject

    ''' <summary>
    ''' The wrapped DAO workspace is fixed at construction; GetObject hands it to code that needs
    ''' the raw COM object, such as DAOWorkspaces.Append.
    ''' </summary>
    Private ReadOnly _obj As DAO.Workspace
    ''' <summary>
    ''' Both collection wrappers start as Nothing and are filled on first use by the matching
    ''' property.
    ''' </summary>
    Private _connections As DAOConnections
    Private _databases As DAODatabases

    ''' <summary>
    ''' Friend, so wrappers are made only inside this assembly, for example by
    ''' DAOWorkspaces.NewObject.
    ''' </summary>
    Friend Sub New(ByVal obj As DAO.Workspace)
        _obj = obj
    End Sub

    Public Sub BeginTrans()
        _obj.BeginTrans()
    End Sub

    Public Sub Close()
        _obj.Close()
    End Sub

    ''' <summary>
    ''' An omitted Options becomes Nothing, which for an Integer is 0, so DAO receives 0 rather than
    ''' a missing argument.
    ''' </summary>
    Public Sub CommitTrans(Optional ByVal Options As Integer = Nothing)
        _obj.CommitTrans(Options)
    End Sub

    ''' <summary>
    ''' The optional argument goes through FixMissing before reaching DAO; the new database is then
    ''' passed to Databases.Add and that call's result is returned.
    ''' </summary>
    Public Function CreateDatabase(ByVal name As String, ByVal connect As String, Optional ByVal [option] As Object = Nothing) As DAODatabase
        Dim obj = _obj.CreateDatabase(name, connect, FixMissing([option]))

        Return Databases.Add(obj)
    End Function

    ''' <summary>
    ''' Always throws NotSupportedException, whatever the arguments.
    ''' </summary>
    <Obsolete("Método não suportado. Sua chamada dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedMethod)> Public Function CreateGroup(Optional ByVal name As Object = Nothing, Optional ByVal pid As Object = Nothing) As Object
        Throw New NotSupportedException
    End Function

    <Obsolete("Método não suportado. Sua chamada dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.UnsupportedMethod)> Public Function CreateUser(Optional ByVal name As Object = Nothing, Optional ByVal pid As Object = Nothing, Optional ByVal password As Object = Nothing) As Object
        Throw New NotSupportedException
    End Function

    Protected Friend Overrides Function GetObject() As Object
        Return _obj
    End Function

    ''' <summary>
    ''' Same pattern as OpenDatabase, but the result is added to the Connections wrapper collection.
    ''' </summary>
    Public Function OpenConnection(ByVal name As String, Optional ByVal options As Object = Nothing, Optional ByVal [readOnly] As Object = Nothing, Optional ByVal connect As String = Nothing) As DAOConnection
        Dim obj = _obj.OpenConnection(name, FixMissing(options), FixMissing([readOnly]), FixMissing(connect))

        Return Connections.Add(obj)
    End Function

    ''' <summary>
    ''' Each optional argument, connect included, goes through FixMissing before the DAO call;
    ''' reading Databases here creates the wrapper collection if it does not exist yet.
    ''' </summary>
    Public Function OpenDatabase(ByVal name As String, Optional ByVal options As Object = Nothing, Optional ByVal [readOnly] As Object = Nothing, Optional ByVal connect As String = Nothing) As DAODatabase
        Dim obj = _obj.OpenDatabase(name, FixMissing(options), FixMissing([readOnly]), FixMissing(connect))

        Return Databases.Add(obj)
    End Function

    Public Sub Rollback()
        _obj.Rollback()
    End Sub

    ''' <summary>
    ''' Built lazily: the first read wraps the DAO Connections collection, and later reads return
    ''' that same wrapper, so any state it keeps is shared by every caller.
    ''' </summary>
    Public ReadOnly Property Connections() As DAOConnections
        Get
            If _connections Is Nothing Then
                _connections = New DAOConnections(_obj.Connections)
            End If

            Return _connections
        End Get
    End Property

    Public ReadOnly Property Databases() As DAODatabases
        Get
            If _databases Is Nothing Then
                _databases = New DAODatabases(_obj.Databases)
            End If

            Return _databases
        End Get
    End Property

    Public Property DefaultCursorDriver() As Integer
        Get
            Return _obj.DefaultCursorDriver
        End Get
        Set(ByVal value As Integer)
            _obj.DefaultCursorDriver = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from debugger windows, so displaying the workspace does not run this getter, which
    ''' always throws.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.", False), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public ReadOnly Property Groups() As Object
        Get
            Throw New NotSupportedException
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Public Property IsolateODBCTrans() As Int16
        Get
            Return _obj.IsolateODBCTrans
        End Get
        Set(ByVal value As Int16)
            _obj.IsolateODBCTrans = value
        End Set
    End Property

    ''' <summary>
    ''' Lookup by index or name is delegated to the Databases wrapper, which is created here if
    ''' needed.
    ''' </summary>
    <DispId(0)> Default Public ReadOnly Property Item(ByVal indexOrName As Object) As DAODatabase
        Get
            Return Databases.Item(indexOrName)
        End Get
    End Property

    Public Property LoginTimeout() As Integer
        Get
            Return _obj.LoginTimeout
        End Get
        Set(ByVal value As Integer)
            _obj.LoginTimeout = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _obj.Name
        End Get
        Set(ByVal value As String)
            _obj.Name = value
        End Set
    End Property

    Public ReadOnly Property Type() As Integer
        Get
            Return _obj.Type
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return _obj.UserName
        End Get
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    <Obsolete("Propriedade não suportada. Atribuir um valor não padrão a essa propriedade dispara uma exceção.", False), VB6Annotation(WarningID:=VB6WarningID.UnsupportedProperty)> _
    Public ReadOnly Property Users() As Object
        Get
            Throw New NotSupportedException
        End Get
    End Property

End Class

<VB6Object("DAO.Workspaces")> Public Class DAOWorkspaces
    Inherits DAODynCollection(Of DAOWorkspace)

    Private ReadOnly _col As DAO.Workspaces

    Friend Sub New(ByVal col As DAO.Workspaces)
        _col = col
    End Sub

    ''' <summary>
    ''' Appends the raw DAO workspace taken from the wrapper, because the underlying collection
    ''' holds COM objects, not wrappers.
    ''' </summary>
    Public Overrides Sub Append(ByVal obj As DAOWorkspace)
        _col.Append(obj.GetObject())
    End Sub

    Public Overrides Sub Delete(ByVal name As String)
        _col.Delete(name)
    End Sub

    Protected Overrides Function GetCollection() As IEnumerable
        Return _col
    End Function

    Protected Overrides Function GetItem(ByVal indexOrName As Object) As Object
        Return _col.Item(indexOrName)
    End Function

    ''' <summary>
    ''' Turns a raw item into a wrapper; each call makes a fresh DAOWorkspace with its own lazily
    ''' built collections.
    ''' </summary>
    Protected Overrides Function NewObject(ByVal obj As Object) As DAOWorkspace
        Return New DAOWorkspace(DirectCast(obj, DAO.Workspace))
    End Function

    Public Overrides Sub Refresh()
        _col.Refresh()
    End Sub

    ''' <summary>
    ''' Reads the live DAO collection each time, so the count reflects Append, Delete and Refresh
    ''' immediately.
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Short
        Get
            Return _col.Count
        End Get
    End Property

End Class
