''' <summary>
''' The constant sets of the rich text box library used by VB6OLEObject.
''' </summary>
Public Class RichTextLib

    <VB6Object("RichTextLib.DisplayTypeConstants")>
    Public Enum DisplayTypeConstants
        rtfDisplayContent = 0
        rtfDisplayIcon = 1
    End Enum

End Class
