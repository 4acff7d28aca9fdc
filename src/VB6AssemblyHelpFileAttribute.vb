''' <summary>
''' Assembly-level attribute carrying a help file name, stored as given and exposed read-only
''' through FileName.
''' </summary>
<AttributeUsageAttribute(AttributeTargets.Assembly)> _
Public Class VB6AssemblyHelpFileAttribute
    Inherits Attribute

    Private _fileName As String

    Public Sub New(ByVal fileName As String)
        _fileName = fileName
    End Sub

    Public ReadOnly Property FileName() As String
        Get
            Return _fileName
        End Get
    End Property
End Class
