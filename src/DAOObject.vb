' Base class for the DAO wrappers. Each subclass returns its COM object from GetObject, and
' Properties casts that object to DAO._DAO to build a DAOProperties wrapper on first read, then
' reuses it.
Imports System.ComponentModel

Public MustInherit Class DAOObject
    ''' <summary>
    ''' Accesses the underlying Microsoft object.
    ''' </summary>
    Protected Friend MustOverride Function GetObject() As Object

    Private _properties As DAOProperties
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Public ReadOnly Property Properties As DAOProperties
        Get
            If _properties Is Nothing Then _properties = New DAOProperties(DirectCast(GetObject, DAO._DAO).Properties)
            Return _properties
        End Get
    End Property

    Protected Sub New()

    End Sub

End Class
