' A StringCollection of file paths that VB6DataObject uses for its file-drop format, with an
' indexer that counts from one. Widening operators move it to and from VB6Variant, and the
' numbered subclasses only register other library names for the same type.
Imports System.Collections.Specialized

<VB6Object("VBRUN.DataObjectFiles", DefaultMember:="Item")>
Public Class VB6DataObjectFiles
    Inherits StringCollection

    Public Shared Widening Operator CType(ByVal obj As VB6DataObjectFiles) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6DataObjectFiles)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6DataObjectFiles
        Return VB6Variant.ConvertToType(Of VB6DataObjectFiles)(var)
    End Operator

    ''' <summary>
    ''' Shadows the zero-based StringCollection indexer: Item(1) is the first path, Item(Count) is
    ''' the last, and 0 falls before the start. Code that holds the object as a StringCollection,
    ''' such as SetFileDropList in VB6DataObject, still reaches the zero-based base indexer.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As String
        Get
            Return MyBase.Item(index - 1)
        End Get
    End Property

End Class

<VB6Object("Threed.SSDataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles10
    Inherits VB6DataObjectFiles
End Class

<VB6Object("ActiveScroll.SSDataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles11
    Inherits VB6DataObjectFiles
End Class

<VB6Object("MSComctlLib.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles2
    Inherits VB6DataObjectFiles
End Class

<VB6Object("MSComCtl2.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles3
    Inherits VB6DataObjectFiles
End Class

<VB6Object("ComCtl3.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles4
    Inherits VB6DataObjectFiles
End Class

<VB6Object("RichTextLib.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles5
    Inherits VB6DataObjectFiles
End Class

<VB6Object("MSMask.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles7
    Inherits VB6DataObjectFiles
End Class

<VB6Object("MSDataListLib.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles8
    Inherits VB6DataObjectFiles
End Class

<VB6Object("TabDlg.DataObjectFiles")>
<VB6Translate("VB6DataObjectFiles", VB6WarningID.None)>
Public Class VB6DataObjectFiles9
    Inherits VB6DataObjectFiles
End Class
