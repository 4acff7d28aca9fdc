''' <summary>
''' Holds the async type, property name and value of an asynchronous property result. All three are
''' fixed by the Friend constructor and exposed read-only, with Value as the default member. The
''' derived VB6AsyncProperty reports an error status when Value is Nothing.
''' </summary>
<VB6Object("VBRUN.AsyncProperty_VB5", _
DefaultMember:="Value")> _
Public Class VB6AsyncProperty_VB5

    Private _asyncType As VBRUN.AsyncTypeConstants
    Private _propertyName As String
    Private _value As Object

    Friend Sub New( _
            ByVal asyncType As VBRUN.AsyncTypeConstants, _
            ByVal propertyName As String, _
            ByVal value As Object)

        _asyncType = asyncType
        _propertyName = propertyName
        _value = value

    End Sub

    Public ReadOnly Property AsyncType() As VBRUN.AsyncTypeConstants
        Get
            Return _asyncType
        End Get
    End Property

    Public ReadOnly Property PropertyName() As String
        Get
            Return _propertyName
        End Get
    End Property

    Public ReadOnly Property Value() As Object
        Get
            Return _value
        End Get
    End Property

End Class
