' Builds a fixed list of the controls on a user control's parent, with the parent itself added
' last. The list is filled once when the object is created, and later enumeration, Count and the
' zero-based Item indexer all read from it. ParentControlsType is only stored and does not change
' the list.
Imports System.Runtime.InteropServices
Imports VBLibrary.VBRUN

<VB6Object("VBRUN.ParentControls", DefaultMember:="Item")> _
Public Class VB6ParentControls
    Implements IEnumerable

    Private _ParentControlsType As ParentControlsType = ParentControlsType.vbNoExtender
    Private ReadOnly _controls As New List(Of Object)()

    Friend Sub New(userControl As VB6UserControl)
        Dim parent = VB6Utils.GetControlParent(userControl)
        _controls.AddRange(parent.Controls6)
        ' Add container to the end of the list
        _controls.Add(parent)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _controls.GetEnumerator()
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return _controls.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As Object
        Get
            Return _controls(index)
        End Get
    End Property

    Public Property ParentControlsType As ParentControlsType
        Get
            Return _ParentControlsType

        End Get
        Set(value As ParentControlsType)
            _ParentControlsType = value
        End Set
    End Property
End Class
