' Wraps the DAO properties collection and single DAO properties. DAOProperties unwraps a
' DAOProperty through GetObject when appending and wraps raw elements as new DAOProperty objects.
' DAOProperty forwards Name, Type, Inherited and Value to its DAO.Property, and it maps the
' DAONull sentinels to DBNull.Value on write only.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

#If DEBUG Then
#End If

<VB6Object("DAO.Properties")> _
Public Class DAOProperties
    Inherits DAODynCollection(Of DAOProperty)

    Private ReadOnly _col As DAO.Properties

    Friend Sub New(ByVal col As DAO.Properties)
        _col = col
    End Sub

    Public Overrides Sub Append(ByVal obj As DAOProperty)
        ' The COM collection receives the DAO.Property, not the wrapper.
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
        ' The index or name goes straight to the COM Item. The raw element is returned here and
        ' wrapped by NewObject.
        Return _col.Item(IndexOrName)
    End Function

    Protected Overrides Function NewObject(ByVal obj As Object) As DAOProperty
        Return New DAOProperty(DirectCast(obj, DAO.Property))
    End Function

    Public Overrides Sub Refresh()
        _col.Refresh()
    End Sub
End Class

<DefaultProperty("Value")> _
<VB6Object("DAO.Property")> _
Public Class DAOProperty
    Inherits DAOObject

    Private ReadOnly _obj As DAO.Property

    Friend Sub New(ByVal obj As DAO.Property)
        _obj = obj
    End Sub

    Protected Friend Overrides Function GetObject() As Object
        Return _obj
    End Function

    Public ReadOnly Property Inherited As Boolean
        Get
            Return _obj.Inherited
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
            ' Tests by reference against the two shared sentinels. The getter returns DBNull
            ' exactly as DAO supplies it, so this mapping works in one direction only.
            If Object.ReferenceEquals(value, DAONull.Text) OrElse Object.ReferenceEquals(value, DAONull.Numeric) Then
                value = DBNull.Value
            End If
            _obj.Value = value
        End Set
    End Property
End Class
