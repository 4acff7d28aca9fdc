''' <summary>
''' Carries the proposed bounds of one control to the BeforeResize handler, which may edit them
''' before they are applied.
''' </summary>
<VB6Object("ActiveResizer.SSResizeOptions")> _
Public Class VB6SSResizeOptions

#Region "Constructors"

    ''' <param name="newLeft">The new left edge position of the control.</param>
    ''' <param name="newTop">The new top edge position of the control.</param>
    ''' <param name="newWidth">The new width of the control.</param>
    ''' <param name="newHeight">The new height of the control.</param>
    ''' <param name="resizeFonts">Whether to resize fonts along with the overall control.</param>
    Public Sub New(ByVal newLeft As Single, ByVal newTop As Single, _
                   ByVal newWidth As Single, ByVal newHeight As Single, ByVal resizeFonts As Boolean)
        MyBase.New()
        Me.NewLeft = newLeft
        Me.NewTop = newTop
        Me.NewWidth = newWidth
        Me.NewHeight = newHeight
        Me.ResizeFonts = resizeFonts
        ' Both flags start True, so the control is moved and sized unless the handler clears them.
        ' Fonts follow ResizeFonts independently.
        Me.ApplyNewPosition = True
        Me.ApplyNewSize = True
    End Sub

#End Region

#Region "Properties"

    Public Property ApplyNewPosition As Boolean
    Public Property ApplyNewSize As Boolean
    Public Property NewHeight As Single
    Public Property NewLeft As Single
    Public Property NewTop As Single
    Public Property NewWidth As Single
    Public Property ResizeFonts As Boolean

#End Region

End Class
