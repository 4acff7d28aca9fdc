Namespace My.Resources

    ''' <summary>
    ''' The library's own resources, read from My Project/Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("VBLibrary.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property DefaultDragIcon() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DefaultDragIcon"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
