' Wraps the DAO recordsets collection for reading. It offers Count, lookup, enumeration of the COM
' collection and Refresh, but overrides no Append or Delete. NewObject wraps each element as a new
' DAORecordset.
Imports System.Runtime.InteropServices

<VB6Object("DAO.Recordsets")> _
Public Class DAORecordsets
    Inherits DAOCollection(Of DAORecordset)

    Private ReadOnly _col As DAO.Recordsets

    Friend Sub New(ByVal col As DAO.Recordsets)
        _col = col
    End Sub


    Public Overrides ReadOnly Property Count As Short
        Get
            Return _col.Count
        End Get
    End Property

    Protected Overrides Function GetCollection() As System.Collections.IEnumerable
        Return _col
    End Function

    Protected Overrides Function GetItem(ByVal IndexOrName As Object) As Object
        ' Returns the raw COM recordset by position or name, unwrapped.
        Return _col.Item(IndexOrName)
    End Function

    Protected Overrides Function NewObject(ByVal obj As Object) As DAORecordset
        Return New DAORecordset(DirectCast(obj, DAO.Recordset))
    End Function

    Public Overrides Sub Refresh()
        _col.Refresh()
    End Sub
End Class
