' https://msdn.microsoft.com/en-us/library/office/aa237521(v=office.11).aspx
''' <summary>
''' Razão pela qual o objeto <see cref="VB6Form.SelectedControls"/> é uma coleção que permite que seu formulário MDI
''' (Multiple Document Interface) <see cref="VB6MdiForm"/> exibir um conjunto arbitrário de controles.
''' </summary>
<VB6Object("VB.SelectedControls", DefaultMember:="Item")>
Public Class VB6SelectedControls
    Inherits VB6ReadOnlyCollection(Of Object)

    ''' <summary>
    ''' This type adds no members. Items and read-only behaviour come from
    ''' VB6ReadOnlyCollection.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
