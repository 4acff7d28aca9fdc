''' <summary>
''' Attribute, repeatable on a class, that stores one Type given positionally and exposes it
''' read-only through the Type property.
''' </summary>
<AttributeUsage(AttributeTargets.Class, AllowMultiple:=True)> _
Public Class VB6ControlSupportAttribute
    Inherits Attribute

    Private ReadOnly _type As Type

    ' This is a positional argument
    Public Sub New(ByVal type As Type)
        Me._type = type
    End Sub

    Public ReadOnly Property Type() As Type
        Get
            Return Me._type
        End Get
    End Property

End Class
