''' <summary>
''' Wraps a single name string, stored without checks, and converts to and from VB6Variant through
''' the generic conversion helpers so it can be held in Variant values.
''' </summary>
Public Class VB6DataMember
    Private _Name As String

    Public Shared Widening Operator CType(ByVal obj As VB6DataMember) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DataMember)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DataMember
        Return VB6Variant.ConvertToType(Of VB6DataMember)(var)
    End Operator

    Public Property Name() As String
        Get
            Return (Me._Name)
        End Get
        Set(ByVal Value As String)
            Me._Name = Value
        End Set
    End Property
End Class
