''' <summary>
''' Groups string constants used across the assembly: property-category names, dotted type names for
''' support and trace libraries, and a line-break character array.
''' </summary>
Friend NotInheritable Class Constants
    Public Const Category_Appearance As String = "Appearance"
    Public Const Category_Behavior As String = "Behavior"
    Public Const Category_Data As String = "Data"
    Public Const Category_DDE As String = "DDE"
    Public Const Category_DragDrop As String = "DragDrop"
    Public Const Category_Font As String = "Font"
    Public Const Category_Help As String = "Help"
    Public Const Category_Layout As String = "Layout"
    Public Const Category_Misc As String = "Misc"
    Public Const Category_Scale As String = "Scale"

    ''' <summary>
    ''' Dotted names stored as plain strings; nothing here checks that such types exist.
    ''' </summary>
    Public Const VB6SupportLib_Printer As String = "VB6SupportLib.Printer"
    Public Const VB6SupportLib_Winsock As String = "VB6SupportLib.Winsock"

    Public Const VB6TraceLib_AppTraceOptions As String = "VB6TraceLib.AppTraceOptions"
    Public Const VB6TraceLib_VB6AppTrace As String = "VB6TraceLib.VB6AppTrace"
    Public Const VB6TraceLib_VB6MethodTrace As String = "VB6TraceLib.VB6MethodTrace"

    ''' <summary>
    ''' Carriage return first, then line feed; ReadOnly fixes only the array reference, so its two
    ''' elements remain writable.
    ''' </summary>
    Public Shared ReadOnly CrLfArray() As Char = New Char() {ControlChars.Cr, ControlChars.Lf}
End Class
