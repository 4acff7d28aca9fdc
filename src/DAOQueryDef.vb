' Wraps a DAO query definition and the collection of them. DAOQueryDef forwards its settings to
' one DAO.QueryDef and runs it through Execute or OpenRecordset. It builds its Fields and
' Parameters wrappers on first access and keeps them for later calls. Its default Item property
' reads from Parameters, not Fields. DAOQueryDefs holds a DAO.QueryDefs collection; Append unwraps
' query defs and NewObject wraps raw elements.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
#If DEBUG Then
#End If

<DefaultProperty("Item"), VB6Object("DAO.QueryDef")> _
Public Class DAOQueryDef
    Inherits DAOObject

    Private ReadOnly _obj As DAO.QueryDef
    ''' <summary>
    ''' These are created on the first read of Fields or Parameters and kept afterwards, so repeated
    ''' reads return the same wrapper objects.
    ''' </summary>
    Private _fields As DAOFields
    Private _parameters As DAOParameters

    Friend Sub New(ByVal obj As DAO.QueryDef)
        _obj = obj
    End Sub

    Public Sub Cancel()
        _obj.Cancel()
    End Sub

    Public Sub Close()
        _obj.Close()
    End Sub

    Public Sub Execute(Optional options As Object = Nothing)
        ' options is passed as received, without Functions.FixMissing, unlike the optional
        ' arguments of OpenRecordset.
        DirectCast(_obj, DAO._QueryDef).Execute(options)
    End Sub
    Public Function OpenRecordset(Optional ByVal type As Object = Nothing, Optional ByVal options As Object = Nothing, Optional ByVal lockEdit As Object = Nothing) As DAORecordset
        ' Each optional argument passes through Functions.FixMissing before the call on
        ' DAO._QueryDef. Every call wraps the returned recordset in a new DAORecordset.
        Dim val = DirectCast(_obj, DAO._QueryDef).OpenRecordset(Functions.FixMissing(type), Functions.FixMissing(options), Functions.FixMissing(lockEdit))
        Return New DAORecordset(val)
    End Function
    Protected Friend Overrides Function GetObject() As Object
        Return _obj
    End Function

    Public Property CacheSize As Integer
        Get
            Return _obj.CacheSize
        End Get
        Set(ByVal value As Integer)
            _obj.CacheSize = value
        End Set
    End Property

    Public Property Connect As String
        Get
            Return _obj.Connect
        End Get
        Set(ByVal value As String)
            _obj.Connect = value
        End Set
    End Property
    Public ReadOnly Property DateCreated As Object
        Get
            Return _obj.DateCreated
        End Get
    End Property
    Public ReadOnly Property Fields As DAOFields
        Get
            ' Wraps the COM Fields collection once; later reads reuse the cached DAOFields.
            If _fields Is Nothing Then _fields = New DAOFields(_obj.Fields)
            Return _fields
        End Get
    End Property
    <DispId(0)>
    Default Public ReadOnly Property Item(ByVal indexOrName As Object) As DAOParameter
        Get
            ' So qd(0) or qd("name") returns a DAOParameter. The lookup goes through the
            ' Parameters wrapper, which is created here if it has not been built yet.
            Return Parameters(indexOrName)
        End Get
    End Property
    Public ReadOnly Property LastUpdated As Object
        Get
            Return _obj.LastUpdated
        End Get
    End Property

    Public Property MaxRecords As Integer
        Get
            Return _obj.MaxRecords
        End Get
        Set(ByVal value As Integer)
            _obj.MaxRecords = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _obj.Name
        End Get
        Set(ByVal value As String)
            _obj.Name = value
        End Set
    End Property

    Public Property ODBCTimeout As Short
        Get
            Return _obj.ODBCTimeout
        End Get
        Set(ByVal value As Short)
            _obj.ODBCTimeout = value
        End Set
    End Property
    Public ReadOnly Property Parameters As DAOParameters
        Get
            If _parameters Is Nothing Then _parameters = New DAOParameters(_obj.Parameters)
            Return _parameters
        End Get
    End Property
    ''' <summary>
    ''' Typed as Object, so whatever DAO holds passes through unconverted.
    ''' </summary>
    Public Property Prepare As Object
        Get
            Return _obj.Prepare
        End Get
        Set(ByVal value As Object)
            _obj.Prepare = value
        End Set
    End Property

    Public ReadOnly Property RecordsAffected As Integer
        Get
            Return _obj.RecordsAffected
        End Get
    End Property

    Public Property ReturnsRecords As Boolean
        Get
            Return _obj.ReturnsRecords
        End Get
        Set(ByVal value As Boolean)
            _obj.ReturnsRecords = value
        End Set
    End Property

    Public Property SQL As String
        Get
            Return _obj.SQL
        End Get
        Set(ByVal value As String)
            _obj.SQL = value
        End Set
    End Property

    Public ReadOnly Property StillExecuting As Boolean
        Get
            Return _obj.StillExecuting
        End Get
    End Property

    Public ReadOnly Property Type As Short
        Get
            Return _obj.Type
        End Get
    End Property

    Public ReadOnly Property Updatable As Boolean
        Get
            Return _obj.Updatable
        End Get
    End Property
End Class

<VB6Object("DAO.QueryDefs")> _
Public Class DAOQueryDefs
    Inherits DAODynCollection(Of DAOQueryDef)

    Private ReadOnly _col As DAO.QueryDefs

    Friend Sub New(ByVal col As DAO.QueryDefs)
        _col = col
    End Sub

    Public Overrides Sub Append(ByVal obj As DAOQueryDef)
        ' Appends the underlying DAO.QueryDef, taken from the wrapper through GetObject.
        _col.Append(obj.GetObject)
    End Sub

    Public Overrides ReadOnly Property Count As Short
        Get
            Return _col.Count
        End Get
    End Property


    Public Overrides Sub Delete(ByVal Name As String)
        _col.Delete(Name)
    End Sub

    Protected Overrides Function GetCollection() As System.Collections.IEnumerable
        Return _col
    End Function

    Protected Overrides Function GetItem(ByVal IndexOrName As Object) As Object
        Return _col.Item(IndexOrName)
    End Function

    Protected Overrides Function NewObject(ByVal obj As Object) As DAOQueryDef
        ' Builds a new DAOQueryDef each time, so separate lookups of the same query def do not
        ' share their cached Fields and Parameters wrappers.
        Return New DAOQueryDef(DirectCast(obj, DAO.QueryDef))
    End Function

    Public Overrides Sub Refresh()
        _col.Refresh()
    End Sub
End Class
