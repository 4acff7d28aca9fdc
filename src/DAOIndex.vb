' Wraps a DAO index object and the DAO collection of indexes so callers work with managed classes
' instead of the COM types. DAOIndex holds one DAO.Index and forwards each property read and write
' to it. Its CreateField method builds a field and returns it as a DAOField. DAOIndexes holds a
' DAO.Indexes collection: Append unwraps a DAOIndex through GetObject, and NewObject wraps raw
' elements.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

#If DEBUG Then
#End If

<VB6Object("DAO.Index")> _
Public Class DAOIndex
    Inherits DAOObject

    ''' <summary>
    ''' The wrapped COM index is set once in a constructor and never replaced, so every member below
    ''' acts on the same DAO object.
    ''' </summary>
    Private ReadOnly _obj As DAO.Index

    Public Sub New()
        ' Builds a new DAO.Index and wraps it, giving a standalone index that a caller can fill in
        ' and later pass to DAOIndexes.Append.
        Me.New(New DAO.Index)
    End Sub

    Friend Sub New(ByVal obj As DAO.Index)
        _obj = obj
    End Sub

    Public Function CreateField(Optional ByVal name As String = Nothing, Optional ByVal type As Object = Nothing, Optional ByVal size As Object = Nothing) As DAOField
        ' The cast to DAO._Index reaches CreateField, and each optional argument passes through
        ' Functions.FixMissing before the COM call. The new field is only returned; nothing here
        ' adds it to Fields.
        Dim val = DirectCast(_obj, DAO._Index).CreateField(Functions.FixMissing(name), Functions.FixMissing(type), Functions.FixMissing(size))
        Return New DAOField(val)
    End Function

    Protected Friend Overrides Function GetObject() As Object
        Return _obj
    End Function

    Public Property Clustered As Boolean
        Get
            Return _obj.Clustered
        End Get
        Set(ByVal value As Boolean)
            _obj.Clustered = value
        End Set
    End Property

    Public ReadOnly Property DistinctCount As Integer
        Get
            Return _obj.DistinctCount
        End Get
    End Property

    ''' <summary>
    ''' Unlike the Fields of table defs and relations, this passes the raw COM value through as
    ''' Object, with no DAOFields wrapper and no caching.
    ''' </summary>
    Public Property Fields As Object
        Get
            Return _obj.Fields
        End Get
        Set(ByVal value As Object)
            _obj.Fields = value
        End Set
    End Property

    Public ReadOnly Property Foreign As Boolean
        Get
            Return _obj.Foreign
        End Get
    End Property

    Public Property IgnoreNulls As Boolean
        Get
            Return _obj.IgnoreNulls
        End Get
        Set(ByVal value As Boolean)
            _obj.IgnoreNulls = value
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

    Public Property Primary As Boolean
        Get
            Return _obj.Primary
        End Get
        Set(ByVal value As Boolean)
            _obj.Primary = value
        End Set
    End Property

    Public Property Required As Boolean
        Get
            Return _obj.Required
        End Get
        Set(ByVal value As Boolean)
            _obj.Required = value
        End Set
    End Property

    Public Property Unique As Boolean
        Get
            Return _obj.Unique
        End Get
        Set(ByVal value As Boolean)
            _obj.Unique = value
        End Set
    End Property
End Class

<VB6Object("DAO.Indexes")> _
Public Class DAOIndexes
    Inherits DAODynCollection(Of DAOIndex)

    Private ReadOnly _col As DAO.Indexes

    Friend Sub New(ByVal col As DAO.Indexes)
        _col = col
    End Sub

    Public Overrides Sub Append(ByVal obj As DAOIndex)
        ' GetObject unwraps the managed index so the COM collection receives the DAO.Index itself.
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
        ' Returns the raw COM element by position or by name; NewObject turns such an element into
        ' a DAOIndex and creates a new wrapper on each call.
        Return _col.Item(IndexOrName)
    End Function

    Protected Overrides Function NewObject(ByVal obj As Object) As DAOIndex
        Return New DAOIndex(DirectCast(obj, DAO.Index))
    End Function

    Public Overrides Sub Refresh()
        _col.Refresh()
    End Sub
End Class
