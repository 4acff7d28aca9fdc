''' <summary>
''' Adds abstract Append and Delete-by-name to DAOCollection, restricted to DAOObject-derived
''' wrapper types.
''' </summary>
Public MustInherit Class DAODynCollection(Of T As DAOObject)
    Inherits DAOCollection(Of T)

    Protected Sub New()
    End Sub

    Public MustOverride Overloads Sub Append(ByVal obj As T)

    Public MustOverride Sub Delete(ByVal name As String)
End Class
