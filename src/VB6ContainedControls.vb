' Holds the items of a user control's Controls6 as a list filled once at construction.
#If Not NO_VB6FRAMEWORK Then
''' ----------------------------------------------------------------------------
''' <summary>
''' Classe para encapsular ControlCollection, obsoleta.
''' </summary>
''' ----------------------------------------------------------------------------
<VB6Object("VBRUN.ContainedControls", DefaultMember:="Item")>
Public Class VB6ContainedControls
    Inherits List(Of Object)

    Private _userControl As VB6UserControl

    Friend Sub New(ByVal userControl As VB6UserControl)
        Me._userControl = userControl
        ' List contents are fixed here; later changes to Controls6 do not appear.
        Me.AddRange(userControl.Controls6)
    End Sub

End Class
#End If
