Partial Public Class VB6Helpers

#Region " Time "

#Region " Timer "

    ''' <summary>
    ''' Calculates a Single value matching the number of seconds from the midnight
    ''' value referencing the current time.
    ''' </summary>
    Public Shared ReadOnly Property Timer() As Single
      Get
        ' Read from VB6Methods.Timer6 on every access; the property keeps no state.
        Return VB6Methods.Timer6()
      End Get
    End Property

#End Region

#End Region

  End Class
