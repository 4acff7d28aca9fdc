Imports System.Drawing
Imports System.Drawing.Printing

Namespace Printing

    ''' <summary> One recorded page: the settings it was started with and its drawn image. </summary>
    Friend Class PrintPageInfo
        Public Property PageSettings As PageSettings
        Public Property Image As Image
    End Class

End Namespace
