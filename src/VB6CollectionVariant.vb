''' <summary>
''' Collection of VB6Variant elements whose Add wraps any value in a new VB6Variant, then passes
''' key, before and after to the base Add.
''' </summary>
<VB6ObjectAttribute("VBA.CollectionVariant", DefaultMember:="Item")> _
Public Class VB6CollectionVariant
    Inherits VB6Collection(Of VB6Variant)

    Public Overloads Sub Add(ByVal value As Object, Optional ByVal key As String = Nothing, Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing)
        ' create a new VB6Variant
        Dim var As New VB6Variant(value)
        MyBase.Add(var, key, before, after)
    End Sub
End Class
