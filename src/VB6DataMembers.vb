''' <summary>
''' A list of VB6DataMember objects whose String overload of Add wraps the text in a new member with
''' that Name and appends it, so callers can add either by name or by object. Widening operators
''' convert the list to and from VB6Variant.
''' </summary>
<VB6Object("VBRUN.DataMembers")>
Public Class VB6DataMembers
    Inherits List(Of VB6DataMember)

    Public Overloads Sub Add(ByVal dataMember As VB6DataMember)
        MyBase.Add(dataMember)
    End Sub

    Public Overloads Sub Add(ByVal dataMember As String)
        Dim member As New VB6DataMember
        member.Name = dataMember
        Me.Add(member)
    End Sub

    Public Shared Widening Operator CType(ByVal obj As VB6DataMembers) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DataMembers)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DataMembers
        Return VB6Variant.ConvertToType(Of VB6DataMembers)(var)
    End Operator
End Class
