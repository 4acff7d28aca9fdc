''' <summary>
''' Reports the change of a bound property; 
''' carries the name of the changed property
''' </summary>
Public Class BoundPropertyChangedEventArgs
    Inherits EventArgs
    Public Sub New(propertyName As String)
        Me.PropertyName = propertyName
    End Sub

    ''' <summary>
    ''' Set once by the constructor, and Nothing if the caller passes Nothing.
    ''' </summary>
    Public ReadOnly PropertyName As String
End Class
