''' <summary>
''' Wraps a DAO.Parameters collection: the parameters of a query, which DAO fills itself, so there is no Append.
''' </summary>
<VB6Object("DAO.Parameters")> _
Public Class DAOParameters
    Inherits DAOCollection(Of DAOParameter)

    Private ReadOnly _col As DAO.Parameters

    Friend Sub New(ByVal col As DAO.Parameters)
        _col = col
    End Sub

    Protected Overrides Function GetCollection() As System.Collections.IEnumerable
        Return _col
    End Function

    Protected Overrides Function GetItem(ByVal indexOrName As Object) As Object
        Return _col.Item(indexOrName)
    End Function

    Protected Overrides Function NewObject(ByVal obj As Object) As DAOParameter
        Return New DAOParameter(DirectCast(obj, DAO.Parameter))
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
