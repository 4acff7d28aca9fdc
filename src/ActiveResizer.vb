''' <summary>
''' Holds the resize-style enumeration, with its VB6 name given by the attribute.
''' </summary>
Public Class ActiveResizer

#Region "Constantes de ActiveResizer"
    <VB6Object("ActiveResizer.Constants_ResizeStyle")> _
    Public Enum Constants_ResizeStyle
        ssAllChildren = 1
        ssSiblings = 0
    End Enum
#End Region

End Class
