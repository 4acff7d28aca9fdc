' Exposes a DAO.Connections collection through DAOCollection, which caches one DAOConnection per
' raw connection; every member here forwards to the COM collection.
Imports System.Collections
Imports System.Collections.Generic

<VB6Object("DAO.Connections")> _
Public Class DAOConnections
    Inherits DAOCollection(Of DAOConnection)

    Private ReadOnly _col As DAO.Connections

    Friend Sub New(ByVal col As DAO.Connections)
        _col = col
    End Sub

    Protected Overrides Function GetCollection() As System.Collections.IEnumerable
        Return _col
    End Function

    Protected Overrides Function GetItem(ByVal indexOrName As Object) As Object
        Return _col.Item(indexOrName)
    End Function

    Protected Overrides Function NewObject(ByVal obj As Object) As DAOConnection
        ' DirectCast throws InvalidCastException for any member that is not a DAO.Connection; the
        ' wrapper gets no database, so one is made lazily later.
        Return New DAOConnection(DirectCast(obj, DAO.Connection))
    End Function

    Public Overrides Sub Refresh()
        _col.Refresh()
    End Sub

    Public Overrides ReadOnly Property Count() As Short
        Get
            Return _col.Count
        End Get
    End Property
End Class
