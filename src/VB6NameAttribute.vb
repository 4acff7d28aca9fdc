''' <summary>
''' Attribute holding a name, which the constructor rejects with ArgumentException when Nothing or
''' empty, then exposes read-only.
''' </summary>
Public Class VB6NameAttribute
    Inherits Attribute

    Private ReadOnly _name As String

    Public Sub New(ByVal name As String)
        If String.IsNullOrEmpty(name) Then
            Throw New ArgumentException("The name cannot be null or empty")
        End If

        _name = name
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property
End Class
