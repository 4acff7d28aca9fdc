Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

<VB6Object("VBRUN.PropertyBag")> _
Public Class VB6PropertyBag

    Public Properties As New StringDictionary(Of Object)

    Public Shared Widening Operator CType(ByVal obj As VB6PropertyBag) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6PropertyBag
        Return VB6Variant.ConvertToType(Of VB6PropertyBag)(var)
    End Operator

    Public Function ReadProperty(ByVal name As String, Optional ByVal defaultValue As Object = Nothing) As Object
        Dim oval As Object = Nothing
        If Properties.TryGetValue(name, oval) Then
            Return oval
        Else
            Return defaultValue
        End If
    End Function

    Public Sub WriteProperty(ByVal name As String, ByVal value As Object, Optional ByVal defaultValue As Object = Nothing)
        If (value Is Nothing AndAlso defaultValue Is Nothing) OrElse (value IsNot Nothing AndAlso value.Equals(defaultValue)) Then
            If Properties.ContainsKey(name) Then
                Properties.Remove(name)
            End If
        Else
            Properties(name) = value
        End If
    End Sub

    Public Property Contents As Object
        Get
            Dim ms As New MemoryStream()
            Dim fmt As New BinaryFormatter()
            fmt.Serialize(ms, Properties)
            Return ms.ToArray()
        End Get
        Set(ByVal value As Object)
            Dim bytes As Byte() = TryCast(value, Byte())
            If bytes Is Nothing Then
                VB6Errors.TypeMismatch(Nothing)
            End If
            Dim ms As New MemoryStream(bytes)
            Dim fmt As New BinaryFormatter()
            Properties = CType(fmt.Deserialize(ms), StringDictionary(Of Object))
        End Set
    End Property
End Class
