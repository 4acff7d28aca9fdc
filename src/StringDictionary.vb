Imports System.Runtime.Serialization

''' <summary>
''' A Dictionary(Of String, T) whose keys compare without regard to case, as VB6 keys, ProgIDs and names do.
''' </summary>
<Serializable()> _
Public Class StringDictionary(Of T)
    Inherits Dictionary(Of String, T)

    Public Sub New()
        MyBase.New(StringComparer.OrdinalIgnoreCase)
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class
