''' <summary>
''' Carries the old runtime name VBRUN.Hyperlink through the VB6Object attribute.
''' </summary>
<VB6Object("VBRUN.Hyperlink")>
Public Class VB6Hyperlink
    Public Sub GoBack()
    End Sub

    Public Sub GoForward()
    End Sub

    ' target is the name of a label, bookmark or URL
    Public Sub NavigateTo(target As String, Optional location As String = "", Optional frameName As String = "")
    End Sub
End Class
