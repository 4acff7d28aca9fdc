' Wraps a DAO table definition and the collection of them. DAOTableDef can start from a new
' DAO.TableDef, builds fields and indexes through CreateField and CreateIndex, and opens
' recordsets. It keeps its Fields and Indexes wrappers once they are first built, and its default
' Item reads from Fields. Newly created fields and indexes are only returned, so a caller adds
' them through Fields.Append and Indexes.Append. The table itself is added through
' DAOTableDefs.Append, which unwraps it with GetObject.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

#If DEBUG Then
#End If

<DefaultProperty("Item"), VB6Object("DAO.TableDef")> _
Public Class DAOTableDef
    Inherits DAOObject

    Private ReadOnly _obj As DAO.TableDef
    ''' <summary>
    ''' Both wrappers are built on first access and reused, so repeated reads return the same
    ''' objects.
    ''' </summary>
    Private _fields As DAOFields
    Private _indexes As DAOIndexes

    Public Sub New()
        ' Wraps a freshly created DAO.TableDef, the starting point for defining a table from code.
        Me.New(New DAO.TableDef)
    End Sub

    Friend Sub New(ByVal obj As DAO.TableDef)
        _obj = obj
    End Sub


    Public Function CreateField(Optional ByVal name As String = Nothing, Optional ByVal type As Object = Nothing, Optional ByVal size As Object = Nothing) As DAOField
        ' The cast to DAO._TableDef reaches CreateField, and the optional arguments pass through
        ' Functions.FixMissing first.
        Dim val = DirectCast(_obj, DAO._TableDef).CreateField(Functions.FixMissing(name), Functions.FixMissing(type), Functions.FixMissing(size))
        Return New DAOField(val)
    End Function

    Public Function CreateIndex(Optional name As String = Nothing) As DAOIndex
        ' Follows the same pattern for indexes; the DAOIndex returned is not yet in Indexes.
        Dim val = DirectCast(_obj, DAO._TableDef).CreateIndex(Functions.FixMissing(name))
        Return New DAOIndex(val)
    End Function

    Protected Friend Overrides Function GetObject() As Object
        Return _obj
    End Function

    Public Function OpenRecordset(Optional ByVal type As Object = Nothing, Optional ByVal options As Object = Nothing) As DAORecordset
        ' Takes only type and options, with no lockEdit argument, unlike
        ' DAOQueryDef.OpenRecordset. Each call wraps the result in a new DAORecordset.
        Dim val = DirectCast(_obj, DAO._TableDef).OpenRecordset(Functions.FixMissing(type), Functions.FixMissing(options))
        Return New DAORecordset(val)
    End Function
    Public Sub RefreshLink()
        _obj.RefreshLink()
    End Sub


    Public Property Attributes As Integer
        Get
            Return _obj.Attributes
        End Get
        Set(ByVal value As Integer)
            _obj.Attributes = value
        End Set
    End Property
    Public ReadOnly Property ConflictTable As String
        Get
            Return _obj.ConflictTable
        End Get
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
            If _fields Is Nothing Then _fields = New DAOFields(_obj.Fields)
            Return _fields
        End Get
    End Property
    Public ReadOnly Property Indexes As DAOIndexes
        Get
            ' Wraps the COM Indexes collection once, so Append and Delete on it act on this
            ' table's indexes.
            If _indexes Is Nothing Then _indexes = New DAOIndexes(_obj.Indexes)
            Return _indexes
        End Get
    End Property
    <DispId(0)>
    Default Public ReadOnly Property Item(indexOrName As Object) As DAOField
        Get
            ' td("ID") returns the same field as td.Fields("ID").
            Return Fields(indexOrName)
        End Get
    End Property
    Public ReadOnly Property LastUpdated As Object
        Get
            Return _obj.LastUpdated
        End Get
    End Property

    Public Property Name As String
        Get
            Return _obj.Name
        End Get
        Set(ByVal value As String)
            _obj.Name = value
        End Set
    End Property

    Public ReadOnly Property RecordCount As Integer
        Get
            Return _obj.RecordCount
        End Get
    End Property

    Public Property ReplicaFilter As Object
        Get
            Return _obj.ReplicaFilter
        End Get
        Set(ByVal value As Object)
            _obj.ReplicaFilter = value
        End Set
    End Property

    Public Property SourceTableName As String
        Get
            Return _obj.SourceTableName
        End Get
        Set(ByVal value As String)
            _obj.SourceTableName = value
        End Set
    End Property

    Public ReadOnly Property Updatable As Boolean
        Get
            Return _obj.Updatable
        End Get
    End Property

    Public Property ValidationRule As String
        Get
            Return _obj.ValidationRule
        End Get
        Set(ByVal value As String)
            _obj.ValidationRule = value
        End Set
    End Property

    Public Property ValidationText As String
        Get
            Return _obj.ValidationText
        End Get
        Set(ByVal value As String)
            _obj.ValidationText = value
        End Set
    End Property

End Class

<VB6Object("DAO.TableDefs")> _
Public Class DAOTableDefs
    Inherits DAODynCollection(Of DAOTableDef)

    Private ReadOnly _col As DAO.TableDefs

    Friend Sub New(ByVal col As DAO.TableDefs)
        _col = col
    End Sub

    Public Overrides Sub Append(ByVal obj As DAOTableDef)
        ' The COM collection gets the DAO.TableDef from GetObject, not the wrapper.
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

    Protected Overrides Function GetItem(ByVal IndexOrName As Object) As Object
        Return _col.Item(IndexOrName)
    End Function

    Protected Overrides Function NewObject(ByVal obj As Object) As DAOTableDef
        ' Each lookup builds a new DAOTableDef, so its Fields and Indexes caches start empty.
        Return New DAOTableDef(DirectCast(obj, DAO.TableDef))
    End Function

    Protected Overrides Function GetCollection() As System.Collections.IEnumerable
        Return _col
    End Function
    Public Overrides Sub Refresh()
        _col.Refresh()
    End Sub

End Class
