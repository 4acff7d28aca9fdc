' Exposes a DAO.Errors collection through DAOCollection, wrapping each raw error once in a cached
' DAOError.
Imports System.Collections
Imports System.Collections.Generic

<VB6Object("DAO.Errors")> _
Public Class DAOErrors
    Inherits DAOCollection(Of DAOError)

    Private ReadOnly _col As DAO.Errors

    Friend Sub New(ByVal col As DAO.Errors)
        _col = col
    End Sub

    Protected Overrides Function GetCollection() As System.Collections.IEnumerable
        Return _col
    End Function

    Protected Overrides Function GetItem(ByVal indexOrName As Object) As Object
        Return _col.Item(indexOrName)
    End Function

    Protected Overrides Function NewObject(ByVal obj As Object) As DAOError
        ' Members that are not DAO.Error fail the DirectCast.
        Return New DAOError(DirectCast(obj, DAO.Error))
    End Function

    ''' <summary>
    ''' Refreshes only the COM collection; the wrapper cache is brought into line on the next
    ''' enumeration or uncached lookup.
    ''' </summary>
    Public Overrides Sub Refresh()
        _col.Refresh()
    End Sub

    Public Overrides ReadOnly Property Count() As Short
        Get
            Return _col.Count
        End Get
    End Property
End Class
