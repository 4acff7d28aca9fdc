' Wraps a DAO relation and the collection of relations. DAORelation forwards its settings to one
' DAO.Relation, creates fields through CreateField, and builds its Fields wrapper on first access.
' Its default Item reads from that Fields wrapper. DAORelations holds a DAO.Relations collection;
' Append unwraps relations and NewObject wraps raw elements.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

#If DEBUG Then
#End If

<DefaultProperty("Item"), VB6Object("DAO.Relation")> _
Public Class DAORelation
    Inherits DAOObject

    Private ReadOnly _obj As DAO.Relation
    ''' <summary>
    ''' Filled lazily by the Fields property and kept for the life of this wrapper.
    ''' </summary>
    Private _fields As DAOFields

    Friend Sub New(ByVal obj As DAO.Relation)
        _obj = obj
    End Sub

    Public Function CreateField(Optional ByVal name As String = Nothing, Optional ByVal type As Object = Nothing, Optional ByVal size As Object = Nothing) As DAOField
        ' Casts to DAO._Relation to reach CreateField and passes each optional argument through
        ' Functions.FixMissing. The field is returned without being added to Fields; a caller does
        ' that through Fields.Append.
        Dim val = DirectCast(_obj, DAO._Relation).CreateField(Functions.FixMissing(name), Functions.FixMissing(type), Functions.FixMissing(size))
        Return New DAOField(val)
    End Function

    Protected Friend Overrides Function GetObject() As Object
        Return _obj
    End Function

    Public Property Attributes As Integer
        Get
            Return _obj.Attributes
        End Get
        Set(ByVal value As Integer)
            _obj.Attributes = value
        End Set
    End Property

    Public ReadOnly Property Fields As DAOFields
        Get
            If _fields Is Nothing Then _fields = New DAOFields(_obj.Fields)
            Return _fields
        End Get
    End Property

    Public Property ForeignTable As String
        Get
            Return _obj.ForeignTable
        End Get
        Set(ByVal value As String)
            _obj.ForeignTable = value
        End Set
    End Property
    <DispId(0)>
    Default Public ReadOnly Property Item(ByVal indexOrName As Object) As DAOField
        Get
            ' rel("Col") gives the same field as rel.Fields("Col"), and reaching it creates the
            ' cached DAOFields if needed.
            Return Fields(indexOrName)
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

    Public Property PartialReplica As Boolean
        Get
            Return _obj.PartialReplica
        End Get
        Set(ByVal value As Boolean)
            _obj.PartialReplica = value
        End Set
    End Property

    Public Property Table As String
        Get
            Return _obj.Table
        End Get
        Set(ByVal value As String)
            _obj.Table = value
        End Set
    End Property
End Class

<VB6Object("DAO.Relations")> _
Public Class DAORelations
    Inherits DAODynCollection(Of DAORelation)

    Private ReadOnly _col As DAO.Relations

    Friend Sub New(ByVal col As DAO.Relations)
        _col = col
    End Sub

    Public Overrides Sub Append(ByVal obj As DAORelation)
        ' GetObject supplies the underlying DAO.Relation to the COM collection.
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

    Protected Overrides Function NewObject(ByVal obj As Object) As DAORelation
        ' Builds a new DAORelation on each call, so a relation looked up twice gets two wrappers
        ' with separate Fields caches.
        Return New DAORelation(DirectCast(obj, DAO.Relation))
    End Function

    Public Overrides Sub Refresh()
        _col.Refresh()
    End Sub
End Class
