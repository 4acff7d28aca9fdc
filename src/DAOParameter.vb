' Wraps one DAO query parameter and forwards each property to the COM object; Name is read-only
' here.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

#If DEBUG Then
#End If

<DefaultProperty("Value"), VB6Object("DAO.Parameter")> _
Public Class DAOParameter
    Inherits DAOObject

    Private ReadOnly _obj As DAO.Parameter

    Friend Sub New(ByVal obj As DAO.Parameter)
        _obj = obj
    End Sub
    Protected Friend Overrides Function GetObject() As Object
        Return _obj
    End Function

    Public Property Direction As Short
        Get
            Return _obj.Direction
        End Get
        Set(ByVal value As Short)
            _obj.Direction = value
        End Set
    End Property

    Public ReadOnly Property Name As String
        Get
            Return _obj.Name
        End Get
    End Property

    Public Property Type As Short
        Get
            Return _obj.Type
        End Get
        Set(ByVal value As Short)
            _obj.Type = value
        End Set
    End Property

    <DispId(0)>
    Public Property Value As Object
        Get
            Return _obj.Value
        End Get
        Set(ByVal value As Object)
            ' Either DAONull sentinel becomes DBNull.Value before reaching DAO. The getter does
            ' not do the reverse, so a null parameter value reads back as DBNull, not as a
            ' sentinel.
            If Object.ReferenceEquals(value, DAONull.Text) OrElse Object.ReferenceEquals(value, DAONull.Numeric) Then
                value = DBNull.Value
            End If
            _obj.Value = value
        End Set
    End Property
End Class
