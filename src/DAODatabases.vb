' Exposes a DAO.Databases collection through DAOCollection, caching one DAODatabase per raw
' database; Count, Refresh and item lookups go straight to the COM collection.
Imports System.Collections
Imports System.Collections.Generic

<VB6Object("DAO.Databases")> _
Public Class DAODatabases
    Inherits DAOCollection(Of DAODatabase)

    Private ReadOnly _col As DAO.Databases

    Friend Sub New(ByVal col As DAO.Databases)
        _col = col
    End Sub

    Protected Overrides Function GetCollection() As System.Collections.IEnumerable
        Return _col
    End Function

    Protected Overrides Function GetItem(ByVal indexOrName As Object) As Object
        Return _col.Item(indexOrName)
    End Function

    Protected Overrides Function NewObject(ByVal obj As Object) As DAODatabase
        ' Wrappers made here have no connection, so their Connection property wraps one on first
        ' read.
        Return New DAODatabase(DirectCast(obj, DAO.Database))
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
