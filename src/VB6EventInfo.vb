''' <summary>
''' Represents a Visual Basic 6-style VBRUN.EventInfo object.
''' </summary>
<VB6Object("VBRUN.EventInfo", DefaultMember:="Name")> _
Public Class VB6EventInfo
    ''' <summary>
    ''' Each instance gets one collection, created here and never replaced, so every caller of
    ''' EventParameters sees the same object.
    ''' </summary>
    Private ReadOnly _eventParameters As New VB6EventParameters()
    Private ReadOnly _name As String

    ''' <summary>
    ''' Friend, so only this assembly creates instances. The name is stored without any check,
    ''' Nothing included.
    ''' </summary>
    Friend Sub New(ByVal name As String)
        _name = name
    End Sub

    ''' <summary>
    ''' Returns a collection of EventParameter objects.
    ''' </summary>
    Public ReadOnly Property EventParameters() As VB6EventParameters
        Get
            Return _eventParameters
        End Get
    End Property

    ''' <summary>
    ''' Contains the name of any raised event.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property
End Class
